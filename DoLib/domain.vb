' Looks up domain registration data over the WHOIS protocol and parses the replies with regular
' expressions. The constructor fills WhoisTable. DoMainInfo uses that table to pick a server from
' a name's last label, and SuffStr uses it to list the known labels, so an instance must be
' constructed before either is used. DoMainIsReg, GetStatus and GetWhoisServer2 each call
' DoMainInfo themselves, so every call sends a fresh query, and GetWhoisServer2 may send two.
' Separately, ChgStr and Buildlist expand a bracketed pattern into every combination of candidate
' names, and DoExplainD maps a label to descriptive text.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Public Class domain
    ''' <summary>
    ''' Holds pairs packed as host|label, so each label's server is the host written right after
    ''' "|label," up to the next "|". DoMainInfo relies on this layout, on the closing "|" after the
    ''' last host, and on no label containing "|" or ",". The field is public, so outside code may
    ''' replace it with any string that keeps the same layout.
    ''' </summary>
    Public WhoisTable As String

    Public Sub New()
        ' The first host has no "|label," in front of it, so the lookup never selects it. The
        ' label "com" resolves to the host on the next line.
        WhoisTable = "whois.centralnic.net|com,"
        WhoisTable = WhoisTable & "whois.crsnic.net|cn,"
        WhoisTable = WhoisTable & "whois.cnnic.net.cn|net,"
        WhoisTable = WhoisTable & "whois.crsnic.net|org,"
        WhoisTable = WhoisTable & "whois.publicinterestregistry.net|edu,"
        WhoisTable = WhoisTable & "whois.educause.net|mil,"
        WhoisTable = WhoisTable & "whois.nic.mil|aero,"
        WhoisTable = WhoisTable & "whois.information.aero|biz,"
        WhoisTable = WhoisTable & "whois.nic.biz|info,"
        WhoisTable = WhoisTable & "whois.afilias.info|mobi,"
        WhoisTable = WhoisTable & "whois.dotmobiregistry.net|museum,"
        WhoisTable = WhoisTable & "whois.museum|name,"
        WhoisTable = WhoisTable & "whois.nic.name|pro,"
        WhoisTable = WhoisTable & "whois.registrypro.pro|travel,"
        WhoisTable = WhoisTable & "whois.nic.travel|ac,"
        WhoisTable = WhoisTable & "whois.nic.ac|ae,"
        WhoisTable = WhoisTable & "whois.aeda.net.ae|af,"
        WhoisTable = WhoisTable & "whois.nic.af|ag,"
        WhoisTable = WhoisTable & "whois.nic.ag|am,"
        WhoisTable = WhoisTable & "whois.nic.am|as,"
        WhoisTable = WhoisTable & "whois.nic.as|at,"
        WhoisTable = WhoisTable & "whois.nic.at|au,"
        WhoisTable = WhoisTable & "whois.ausregistry.net.au|be,"
        WhoisTable = WhoisTable & "whois.dns.be|bg,"
        WhoisTable = WhoisTable & "whois.register.bg|bj,"
        WhoisTable = WhoisTable & "whois.nic.bj|br,"
        WhoisTable = WhoisTable & "whois.nic.br|bz,"
        WhoisTable = WhoisTable & "whois.belizenic.bz|ca,"
        WhoisTable = WhoisTable & "whois.cira.ca|cd,"
        WhoisTable = WhoisTable & "whois.nic.cd|ch,"
        WhoisTable = WhoisTable & "whois.nic.ch|ci,"
        WhoisTable = WhoisTable & "www.nic.ci|ck,"
        WhoisTable = WhoisTable & "whois.nic.ck|cl,"
        WhoisTable = WhoisTable & "whois.nic.cl|cx,"
        WhoisTable = WhoisTable & "whois.nic.cx|cz,"
        WhoisTable = WhoisTable & "whois.nic.cz|de,"
        WhoisTable = WhoisTable & "whois.denic.de|dk,"
        WhoisTable = WhoisTable & "whois.dk-hostmaster.dk|eu,"
        WhoisTable = WhoisTable & "whois.eu|fi,"
        WhoisTable = WhoisTable & "whois.ficora.fi|fj,"
        WhoisTable = WhoisTable & "whois.usp.ac.fj|fo,"
        WhoisTable = WhoisTable & "whois.ripe.net|fr,"
        WhoisTable = WhoisTable & "whois.nic.fr|gd,"
        WhoisTable = WhoisTable & "whois.adamsnames.tc|gg,"
        WhoisTable = WhoisTable & "whois.channelisles.net|gm,"
        WhoisTable = WhoisTable & "whois.ripe.net|gs,"
        WhoisTable = WhoisTable & "whois.nic.gs|hk,"
        WhoisTable = WhoisTable & "whois.hkirc.hk|hu,"
        WhoisTable = WhoisTable & "whois.nic.hu|id,"
        WhoisTable = WhoisTable & "whois.idnic.net.id|ie,"
        WhoisTable = WhoisTable & "whois.domainregistry.ie|il,"
        WhoisTable = WhoisTable & "whois.isoc.org.il|in,"
        WhoisTable = WhoisTable & "whois.registry.in|io,"
        WhoisTable = WhoisTable & "whois.nic.io|ir,"
        WhoisTable = WhoisTable & "whois.nic.ir|is,"
        WhoisTable = WhoisTable & "whois.isnet.is|it,"
        WhoisTable = WhoisTable & "whois.nic.it|je,"
        WhoisTable = WhoisTable & "whois.channelisles.net|jp,"
        WhoisTable = WhoisTable & "whois.jprs.jp|kg,"
        WhoisTable = WhoisTable & "whois.domain.kg|kr,"
        WhoisTable = WhoisTable & "whois.nic.or.kr|kz,"
        WhoisTable = WhoisTable & "whois.nic.kz|la,"
        WhoisTable = WhoisTable & "whois.nic.la|li,"
        WhoisTable = WhoisTable & "whois.nic.li|lk,"
        WhoisTable = WhoisTable & "whois.nic.lk|lt,"
        WhoisTable = WhoisTable & "whois.domreg.lt|lu,"
        WhoisTable = WhoisTable & "whois.dns.lu|lv,"
        WhoisTable = WhoisTable & "whois.nic.lv|mc,"
        WhoisTable = WhoisTable & "whois.ripe.net|my,"
        WhoisTable = WhoisTable & "whois.mynic.net.my|na,"
        WhoisTable = WhoisTable & "whois.na-nic.com.na|nc,"
        WhoisTable = WhoisTable & "whois.nc|nf,"
        WhoisTable = WhoisTable & "whois.nic.nf|nl,"
        WhoisTable = WhoisTable & "whois.domain-registry.nl|no,"
        WhoisTable = WhoisTable & "whois.norid.no|nu,"
        WhoisTable = WhoisTable & "whois.nic.nu|pe,"
        WhoisTable = WhoisTable & "kero.yachay.pe|pl,"
        WhoisTable = WhoisTable & "whois.dns.pl|pm,"
        WhoisTable = WhoisTable & "whois.nic.fr|pt,"
        WhoisTable = WhoisTable & "whois.dns.pt|re,"
        WhoisTable = WhoisTable & "whois.nic.fr|ro,"
        WhoisTable = WhoisTable & "whois.rotld.ro|ru,"
        WhoisTable = WhoisTable & "whois.ripn.net|sa,"
        WhoisTable = WhoisTable & "saudinic.net.sa|sb,"
        WhoisTable = WhoisTable & "whois.nic.net.sb|se,"
        WhoisTable = WhoisTable & "whois.nic-se.se|sg,"
        WhoisTable = WhoisTable & "whois.nic.net.sg|sh,"
        WhoisTable = WhoisTable & "whois.nic.sh|si,"
        WhoisTable = WhoisTable & "whois.arnes.si|sk,"
        WhoisTable = WhoisTable & "whois.sk-nic.sk|sm,"
        WhoisTable = WhoisTable & "whois.ripe.net|st,"
        WhoisTable = WhoisTable & "whois.nic.st|su,"
        WhoisTable = WhoisTable & "whois.ripn.net|tc,"
        WhoisTable = WhoisTable & "whois.adamsnames.tc|tf,"
        WhoisTable = WhoisTable & "whois.nic.tf|th,"
        WhoisTable = WhoisTable & "whois.thnic.net|tl,"
        WhoisTable = WhoisTable & "whois.nic.tl|tm,"
        WhoisTable = WhoisTable & "whois.nic.tm|to,"
        WhoisTable = WhoisTable & "whois.tonic.to|tv,"
        WhoisTable = WhoisTable & "whois.nic.tv|tw,"
        WhoisTable = WhoisTable & "whois.twnic.net|ua,"
        WhoisTable = WhoisTable & "whois.ua|uk,"
        WhoisTable = WhoisTable & "whois.nic.uk|us,"
        WhoisTable = WhoisTable & "whois.nic.us|uz,"
        WhoisTable = WhoisTable & "whois.cctld.uz|va,"
        WhoisTable = WhoisTable & "whois.ripe.net|vc,"
        WhoisTable = WhoisTable & "whois.opensrs.net|ve,"
        WhoisTable = WhoisTable & "whois.nic.ve|vg,"
        WhoisTable = WhoisTable & "whois.adamsnames.tc|wf,"
        WhoisTable = WhoisTable & "whois.nic.wf|ws,"
        WhoisTable = WhoisTable & "whois.samoanic.ws|yt,"
        WhoisTable = WhoisTable & "whois.nic.yt|cc,"
        WhoisTable = WhoisTable & "whois.nic.cc|co,"
        WhoisTable = WhoisTable & "whois.nic.co|me,"
        WhoisTable = WhoisTable & "whois.nic.me|ba,"
        WhoisTable = WhoisTable & "whois.ripe.net|asia,"
        WhoisTable = WhoisTable & "whois.crsnic.net|ge,"
        WhoisTable = WhoisTable & "whois.ripe.net|nz,"
        ' The trailing "|" ends the last host, which lets the lookup for "nz" find where its host
        ' ends, as it does for every other entry.
        WhoisTable = WhoisTable & "whois.srs.net.nz|"
    End Sub

#Region "Vilidate All Domain"

    ''' <summary>
    ''' The pattern has no anchors, so the result is True when at least one word character, "|", "."
    ''' or "_" appears anywhere in the input. It is False only when none appear, such as for an
    ''' empty string or one made only of other punctuation.
    ''' </summary>
    Public Function vilidate(ByVal InputStr) As Boolean
        Dim isMatch As Boolean
        Dim Regex As Regex = New Regex("\w|[\|]|[\.]|[_]")
        isMatch = Regex.IsMatch(InputStr)
        If isMatch Then
            vilidate = True
        Else
            vilidate = False
        End If
        Regex = Nothing
    End Function

    ''' <summary>
    ''' Normalises a pattern into slots separated by "|", each slot a comma list of alternatives.
    ''' Text outside brackets and each bracket group become their own slots, and spaces and brackets
    ''' are dropped. For example "A[b,c]d" is lowercased, wrapped to "[a[b,c]d]" and comes out as
    ''' "a|b,c|d". A blank or whitespace-only input returns "!Input".
    ''' </summary>
    Public Function ChgStr(ByVal InputStr) As String
        If Not Trim(InputStr) = "" Then
            ChgStr = LCase(InputStr)
            ' Wrapping in brackets and then turning each "]" into "][[[[[" and each "[" into
            ' "]]]]][" marks every group boundary with runs of both brackets. The later steps
            ' collapse these runs so that each boundary becomes a single "][" pair.
            ChgStr = "[" & ChgStr & "]"
            ChgStr = Replace(ChgStr, "]", "][[[[[", 1, -1, CompareMethod.Binary)
            ChgStr = Replace(ChgStr, "[", "]]]]][", 1, -1, CompareMethod.Binary)
            ' Removing "[]" deletes the empty groups that sit between consecutive padding runs,
            ' leaving plain runs of "]" followed by one "[".
            ChgStr = Replace(ChgStr, "[]", "", 1, -1, CompareMethod.Binary)
            ' Replace is repeated until no pair remains, because one pass over "]]]]" only halves
            ' the run to "]]".
            While InStr(ChgStr, "]]") <> 0
                ChgStr = Replace(ChgStr, "]]", "]", 1, -1, CompareMethod.Binary)
            End While
            While InStr(ChgStr, "[[") <> 0
                ChgStr = Replace(ChgStr, "[[", "[", 1, -1, CompareMethod.Binary)
            End While
            While InStr(ChgStr, ",,") <> 0
                ChgStr = Replace(ChgStr, ",,", ",", 1, -1, CompareMethod.Binary)
            End While
            ' Every boundary is now a single "][", which becomes the slot separator; in the traced
            ' example "][a][b,c][d][" turns into "|a|b,c|d|".
            ChgStr = Replace(ChgStr, "][", "|", 1, -1, CompareMethod.Binary)
            ChgStr = Replace(ChgStr, "],[", "|", 1, -1, CompareMethod.Binary)
            ChgStr = Replace(ChgStr, " ", "", 1, -1, CompareMethod.Binary)
            ' Any bracket left unpaired is stripped here rather than kept as text.
            ChgStr = Replace(ChgStr, "[", "", 1, -1, CompareMethod.Binary)
            ChgStr = Replace(ChgStr, "]", "", 1, -1, CompareMethod.Binary)
            While InStr(ChgStr, ",,") <> 0
                ChgStr = Replace(ChgStr, ",,", ",", 1, -1, CompareMethod.Binary)
            End While
            ' A comma next to a separator would create an empty alternative, so it is merged into
            ' the "|", and doubled separators are then collapsed.
            ChgStr = Replace(ChgStr, "|,", "|", 1, -1, CompareMethod.Binary)
            ChgStr = Replace(ChgStr, ",|", "|", 1, -1, CompareMethod.Binary)
            While InStr(ChgStr, "||") <> 0
                ChgStr = Replace(ChgStr, "||", "|", 1, -1, CompareMethod.Binary)
            End While
            ' Each test removes at most one character. The separators left by the initial wrapping
            ' are cut, turning "|a|b,c|d|" into "a|b,c|d", and then a single leading or trailing
            ' comma is cut.
            If Left(ChgStr, 1) = "|" Then ChgStr = Right(ChgStr, Len(ChgStr) - 1)
            If Right(ChgStr, 1) = "|" Then ChgStr = Left(ChgStr, Len(ChgStr) - 1)
            If Left(ChgStr, 1) = "," Then ChgStr = Right(ChgStr, Len(ChgStr) - 1)
            If Right(ChgStr, 1) = "," Then ChgStr = Left(ChgStr, Len(ChgStr) - 1)
        Else
            ChgStr = "!Input"
        End If
    End Function

    ''' <summary>
    ''' Expands ChgStr's slot list into every combination that takes one alternative from each slot
    ''' in order, putting a "|" before each combination. It returns "InputErr" when vilidate rejects
    ''' the normalised text. For "a[b,c]d" the slots are a, b or c, and d, and the result is
    ''' "|abd|acd". The number of results is the product of the slot sizes.
    ''' </summary>
    Public Function Buildlist(ByVal InputStr) As String
        Dim tempstr As String = ""
        Dim checkstr As String = ""
        Dim tag() As Integer
        Dim Alternatives(70, 1500) As String
        ReDim tag(70)
        Dim ArrTemp
        Dim ArrC As Integer = 0
        Dim AddrStr
        tempstr = ChgStr(InputStr)
        If vilidate(tempstr) Then
            AddrStr = Split(tempstr, "|")
            ArrC = UBound(AddrStr)
            ' One row per slot and 71 columns (0 to 70). A slot with more than 71 alternatives
            ' indexes past the end and throws, since nothing here catches it.
            ReDim Alternatives(ArrC, 70)
            For verti As Integer = 0 To ArrC
                ' Columns 0 to 69 are set to "". Column 70 stays Nothing, which compares equal to
                ' "" in the loops below, so an empty cell marks the end of every slot's list
                ' either way.
                For hori As Integer = 0 To 69
                    Alternatives(verti, hori) = ""
                Next
            Next
            ' tag holds the current alternative index of each slot and works like an odometer,
            ' with the last slot turning fastest.
            ReDim tag(ArrC)
            For verti As Integer = 0 To ArrC
                tag(verti) = 0
                ArrTemp = Split(AddrStr(verti), ",")
                For hori As Integer = 0 To (UBound(ArrTemp))
                    Alternatives(verti, hori) = ArrTemp(hori)
                Next
            Next
            ' The loop stops once the first slot has moved past its last alternative, which
            ' happens only after every later slot has wrapped around.
            While Alternatives(0, tag(0)) <> ""
                ' Keeps the Windows Forms message loop running while a large product is enumerated
                ' on the calling thread.
                Application.DoEvents()
                tempstr = ""
                For verti As Integer = 0 To ArrC
                    ' When a slot's index reaches an empty cell, that slot and all later ones
                    ' reset to 0, the previous slot advances by one, and this pass adds no name.
                    ' With slots a, b|c, d: pass one yields "abd"; pass two finds slot 2 empty at
                    ' index 1 and advances slot 1; pass three yields "acd".
                    If Alternatives(verti, tag(verti)) <> "" Then
                        tempstr = tempstr & Alternatives(verti, tag(verti))
                    Else
                        tempstr = ""
                        ' An empty cell in slot 0 means the enumeration is over, and there is no
                        ' earlier slot to advance.
                        If verti < 1 Then Exit For
                        For Item As Integer = verti To ArrC
                            tag(Item) = 0
                        Next
                        ' Setting the last index to -1 cancels the unconditional increment after
                        ' the loop, so the next pass starts that slot at 0 again.
                        tag(ArrC) = -1
                        tag(verti - 1) = tag(verti - 1) + 1
                        Exit For
                    End If
                Next
                tag(ArrC) = tag(ArrC) + 1
                ' Passes that hit an empty cell leave tempstr empty and add nothing.
                If tempstr <> "" Then
                    checkstr = checkstr & "|" & tempstr
                End If
            End While
            Buildlist = checkstr
        Else
            Buildlist = "InputErr"
        End If
    End Function

#End Region

#Region "doWhoisServer"

    ''' <summary>
    ''' Sends the name plus CRLF in UTF-8 over TCP port 43 and returns the decoded reply. Any
    ''' exception, including a failed connect, an unresolvable host or a read that waits more than
    ''' 10 seconds, comes back as "ServerErr" instead of being thrown.
    ''' </summary>
    Public Function doWhoisQuery(ByVal domain As String, ByVal server As String) As String
        Dim tmp As String = ""
        Dim whoisclient As New System.Net.Sockets.TcpClient
        ' TcpClient timeouts are in milliseconds, so the send limit is 10 ms while the read limit
        ' is 10 seconds.
        whoisclient.SendTimeout = 10
        whoisclient.ReceiveTimeout = 10000
        Try
            whoisclient.Connect(server, 43)
            Dim whoisstream As System.Net.Sockets.NetworkStream = whoisclient.GetStream
            If whoisstream.CanWrite = True And whoisstream.CanRead = True Then
                Dim reqmsg() As Byte = System.Text.Encoding.UTF8.GetBytes(domain & vbCrLf)
                whoisstream.Write(reqmsg, 0, reqmsg.Length)
                ' VB array bounds are inclusive, so the buffer holds ReceiveBufferSize + 1 bytes,
                ' and each read asks for at most ReceiveBufferSize of them.
                Dim resmsg(whoisclient.ReceiveBufferSize) As Byte
                Dim bytcount As Integer = whoisstream.Read(resmsg, 0, whoisclient.ReceiveBufferSize)
                ' Reading goes on until the 0 returned at end of stream ends the loop.
                While bytcount > 0
                    tmp = tmp & System.Text.Encoding.UTF8.GetString(resmsg, 0, bytcount)
                    bytcount = whoisstream.Read(resmsg, 0, whoisclient.ReceiveBufferSize)
                End While
            Else
                ' These messages come back in place of a reply, in the same way as the text a
                ' server would send.
                If whoisstream.CanWrite = False Then
                    tmp = "Cannot write data to this stream."
                ElseIf whoisstream.CanRead = False Then
                    tmp = "Cannot read data from this stream."
                End If
            End If
        Catch ex As Exception
            tmp = "ServerErr"
        End Try
        ' Close sits after the Try block, so the client is closed whether the query succeeded or
        ' ended in "ServerErr".
        whoisclient.Close()
        doWhoisQuery = tmp
    End Function

    ''' <summary>
    ''' Returns the raw WHOIS reply, or "SuffNull", "SuffErr", "UnErr" or one of doWhoisQuery's
    ''' error strings, all as ordinary text. Only the suffix, the text after the last dot, is
    ''' lowercased for the lookup; the name is sent as given.
    ''' </summary>
    Public Function DoMainInfo(ByVal domain)
        ' CR, LF and every space, not only the outer ones, are removed before both the label
        ' lookup and the query, so "exa mple.com" is sent as "example.com".
        domain = Replace(domain, Chr(13), "")
        domain = Replace(domain, Chr(10), "")
        domain = Replace(domain, " ", "")
        domain = Trim(domain)
        ' Subtracting the position of the last dot from the length leaves the label after it. With
        ' no dot, InStrRev gives 0 and the whole name is taken as the label, so "com" alone looks
        ' up the com server.
        Dim tmp As String = LCase(Right(domain, Len(domain) - InStrRev(domain, ".")))
        ' An empty label comes from an empty name or from one that ends in a dot.
        If tmp = "" Then
            DoMainInfo = "SuffNull"
            Exit Function
        End If
        Dim tmpint As Integer
        Dim doServer As String
        Dim tmp2 As Integer
        Try
            ' Searching for "|label," rather than the bare label keeps "co" from matching inside
            ' "com". InStr returns the first hit.
            tmpint = InStr(WhoisTable, "|" & tmp & ",")
            If tmpint < 1 Then
                DoMainInfo = "SuffErr"
                Exit Function
            Else
                ' tmp2 is the distance from the match to the next "|", and the Mid start skips the
                ' "|", the label and the ",". For "com" found at position 21, the next "|" is at
                ' 42, so tmp2 is 21 and the host is the 16 characters from position 26,
                ' "whois.crsnic.net".
                tmp2 = InStr((tmpint + Len(tmp)), WhoisTable, "|") - tmpint
                doServer = Mid(WhoisTable, tmpint + 2 + Len(tmp), tmp2 - 2 - Len(tmp))
                tmp = doWhoisQuery(domain, doServer)
                DoMainInfo = tmp
                Exit Function
            End If
        Catch ex As Exception
            ' Any failure in the position arithmetic or the call ends here as "UnErr";
            ' doWhoisQuery itself reports its own failures as "ServerErr".
            DoMainInfo = "UnErr"
            Exit Function
        End Try
    End Function
    ''' <summary>
    ''' Returns "no" when the reply is empty or contains any listed not-found phrase. Otherwise it
    ''' returns "updated|created|expires" built from the three date helpers, with "UPERR", "CRERR"
    ''' or "EXERR" wherever a date was not found. Error strings such as "ServerErr" match none of
    ''' the phrases, so they produce "UPERR|CRERR|EXERR".
    ''' </summary>
    Public Function DoMainIsReg(ByVal domain)
        Dim tmp As String = LCase(DoMainInfo(domain))
        If tmp = "" Then
            DoMainIsReg = "no"
            Exit Function
        End If
        Dim isMatch As Boolean
        Dim pattern As String
        ' Both the reply and the pattern are lowercased, so matching ignores case. The dots in the
        ' phrases are regex wildcards that match any character.
        pattern = LCase("(No information found in WHOIS|no found|Invalid query or domain name not known in Dot TK Domain Registry|.nl is free|no matching record|Status: free|UNSUPPORTED EXTENSION|Not Registered|no existe|not exist in database|No match|No information available|Not Found|nothing found|referto: whois -h whois.aunic.net -p 43 -s AUNIC -T domain |No such domain|No entries|No data found|is not registered|No data was found|Referencias de Organization No Encontradas|not a registered domain|No Records Found|Sorry - no|not have an entry|domain available for registration)")
        Dim Regcheck As Regex = New Regex(pattern)
        isMatch = Regcheck.IsMatch(tmp)
        If isMatch Then
            DoMainIsReg = "no"
            Exit Function
        End If
        ' Each helper strips its label only when whitespace follows it. These Replace calls remove
        ' "updated date:", "creation date:" and "expiration date:" when the value follows with no
        ' space.
        DoMainIsReg = Replace(UpdatedDate(tmp), "updated date:", "") & "|" & Replace(CreationDate(tmp), "creation date:", "") & "|" & Replace(ExpirationDate(tmp), "expiration date:", "")
    End Function

    ''' <summary>
    ''' Returns the first token containing "@" from a reply. For names ending in "cn" the first
    ''' reply is used. Otherwise the last "whois server:" line in the first reply names a second
    ''' server, which is queried with the same name, and "" is returned when no such line exists.
    ''' </summary>
    Public Function GetWhoisServer2(ByVal Domain)
        Dim str As String = LCase(DoMainInfo(Domain))
        Dim i As Integer
        ' The test is on the name as passed, before any trimming or lowercasing, so "EXAMPLE.CN"
        ' or a name with a trailing space takes the referral branch.
        If Right(Domain, 2) = "cn" Then
            GetWhoisServer2 = GetDoEmReg(str)
        Else
            Dim pattern As String
            pattern = "(Whois Server:)\s?[0-9a-z\.\-]*"
            Dim myval As String = ""
            ' The reply is lowercased, so the pattern is lowercased too. The loop keeps the last
            ' match, and the host part may hold only letters, digits, dots and hyphens.
            Dim reg As New Regex(LCase(pattern))
            Dim Matchcoll As MatchCollection

            Matchcoll = reg.Matches(str)
            For i = 0 To Matchcoll.Count - 1
                myval = Matchcoll.Item(i).Value
            Next
            If myval = "" Then
                GetWhoisServer2 = ""
                Exit Function
            End If
            ' Once the label is removed, Trim drops the optional space the pattern allowed before
            ' the host.
            myval = Trim(Replace(myval, "whois server:", ""))
            str = LCase(doWhoisQuery(Domain, myval))
            GetWhoisServer2 = GetDoEmReg(str)
            reg = Nothing
        End If
    End Function
    ''' <summary>
    ''' Returns the last value in the lowercased reply that follows one of these labels: an optional
    ''' space, then three parts joined by hyphens or dots, the last part digits. The label is
    ''' removed from the result, and "UPERR" is returned when nothing matches. Because \w+ accepts
    ''' letters, the middle part may be a month name.
    ''' </summary>
    Private Function UpdatedDate(ByVal str)
        Dim pattern As String
        Dim tmp As String = "(updated on:|modified:|Updated Date:|changed:|last updated on)"
        pattern = tmp & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim myval As String = ""
        Dim reg As New Regex(LCase(pattern))
        Dim Matchcoll As MatchCollection
        Matchcoll = reg.Matches(str)
        For i = 0 To Matchcoll.Count - 1
            myval = Matchcoll.Item(i).Value
        Next
        If myval = "" Then myval = "UPERR"
        Dim LabelReg As Regex = New Regex(LCase(tmp & "\s"))
        myval = LabelReg.Replace(myval, "")
        UpdatedDate = myval
    End Function
    ''' <summary>
    ''' Works like UpdatedDate with the creation labels and "CRERR". The labels are lowercased with
    ''' the pattern so they match the lowercased reply DoMainIsReg passes in.
    ''' </summary>
    Private Function CreationDate(ByVal str)
        Dim pattern As String
        Dim tmp As String = "(creation date:|registration date:|Created On:|domain name commencement date:|Registered:|Record created on|created:|Create Date:)"
        pattern = tmp & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim myval As String = ""
        Dim reg As New Regex(LCase(pattern))
        Dim Matchcoll As MatchCollection
        Matchcoll = reg.Matches(str)
        For i = 0 To Matchcoll.Count - 1
            myval = Matchcoll.Item(i).Value
        Next
        If myval = "" Then myval = "CRERR"
        Dim LabelReg As Regex = New Regex(LCase(tmp & "\s"))
        myval = LabelReg.Replace(myval, "")
        CreationDate = myval
    End Function
    ''' <summary>
    ''' Works like UpdatedDate with the expiry labels, including "paid-till:", and returns "EXERR"
    ''' when nothing matches.
    ''' </summary>
    Private Function ExpirationDate(ByVal str)
        Dim pattern As String
        Dim tmp As String = "(expiration date:|Expires:|expiry date:|expire:|Record expires on|paid-till:)"
        pattern = tmp & "\s?\w+(\-|\.)\w+(\-|\.)\d+"
        Dim myval As String = ""
        Dim reg As New Regex(LCase(pattern))
        Dim Matchcoll As MatchCollection
        Matchcoll = reg.Matches(str)
        For i = 0 To Matchcoll.Count - 1
            myval = Matchcoll.Item(i).Value
        Next
        If myval = "" Then myval = "EXERR"
        Dim LabelReg As Regex = New Regex(LCase(tmp & "\s"))
        myval = LabelReg.Replace(myval, "")
        ExpirationDate = myval
    End Function

    ''' <summary>
    ''' Returns the first word after "status:" in the lowercased reply, or "" when there is no
    ''' status line. \w+ stops at the first space or punctuation, so only one word comes back.
    ''' </summary>
    Public Function GetStatus(ByVal domain)
        Dim str As String = LCase(DoMainInfo(domain))
        Dim i As Integer
        Dim pattern As String
        pattern = "(status:)\s*\w+"
        Dim myval As String = ""
        Dim regonhtml As New Regex(pattern)
        Dim Matchcoll As MatchCollection
        Matchcoll = regonhtml.Matches(str)
        For i = 0 To Matchcoll.Count - 1
            ' Item(0) is read on every pass, so the value is the first match, not the last.
            myval = Matchcoll.Item(0).Value
        Next
        myval = LCase(myval)
        myval = Replace(myval, "status:", "")
        myval = Trim(myval)
        GetStatus = myval
    End Function

    ''' <summary>
    ''' Returns the first run of letters, digits, dots and hyphens around an "@", or "" if there is
    ''' none. Both sides may be empty, so a lone "@" yields "@". The character class lists only
    ''' lowercase letters, and both callers pass lowercased text.
    ''' </summary>
    Public Function GetDoEmReg(ByVal str)
        Dim i As Integer
        Dim pattern As String
        pattern = "[0-9a-z\.\-]*@[0-9a-z\.\-]*"
        Dim myval As String = ""
        Dim reg As New Regex(pattern)
        Dim Matchcoll As MatchCollection

        Matchcoll = reg.Matches(str)
        For i = 0 To Matchcoll.Count - 1
            myval = Matchcoll.Item(0).Value
        Next
        myval = LCase(myval)
        myval = Trim(myval)
        GetDoEmReg = myval
    End Function


#End Region

#Region "DoExplain"

    ''' <summary>
    ''' Takes a label without its dot, such as "cn", searches the entries for ".cn:" and returns the
    ''' text after it; the first matching entry wins. A fixed fallback text is returned when nothing
    ''' matches. The search is case-sensitive, and a label passed with its dot becomes "..cn:",
    ''' which matches nothing.
    ''' </summary>
    Public Function DoExplainD(ByVal domaintemp)
        Dim Explain As String = ""
        Dim Entries
        Dim arrstr As String
        arrstr = "|.com:商业组织,公司|.edu:教研机构|.gov:政府部门|.int:国际组织|.mil:美国军部|.net:网络服务商|"
        arrstr = arrstr & ".org:非盈利组织|.at:奥地利|.ad:安道尔|.ae:阿联酋|.af:阿富汗|.ai:安奎拉|.al:阿尔巴尼亚|.am:亚美尼亚|.ao:安哥拉|.aq:南极洲|.ar:阿根廷|"
        arrstr = arrstr & ".as:美属萨摩亚群岛|.au:澳大利亚|.az:阿塞拜疆|.ba:波斯尼亚和黑塞哥维那|.bb:巴巴多斯|.bd:孟加拉|.be:比利时|.bf:布基那法索|.bg:保加利亚|"
        arrstr = arrstr & ".bh:巴林|.bi:布隆迪|.bj:贝宁|.bm:百慕大|.bn:文莱|.bo:玻利维亚|.br:巴西|.bs:巴哈马|.bt:不丹|.bw:博茨瓦纳|.bz:伯里兹|.ca:加拿大|"
        arrstr = arrstr & ".cf:中非共和国|.cg:刚果|.ch:瑞士|.ci:象牙海岸|.ck:库克群岛|.cl:智利|.cm:喀麦隆|.cn:中国|.co:哥伦比亚|.cr:哥斯达黎加|.cs:捷克斯洛伐克（前）|"
        arrstr = arrstr & ".cu:古巴|.cv:佛得角群岛|.cy:塞浦路斯|.cz:捷克共和国|.de:德国|.dj:吉布提|.dk:丹麦|.dm:多米尼加|.do:多米尼加共和国|.dz:阿尔及利亚|.ec:厄瓜多尔|"
        arrstr = arrstr & ".ee:爱沙尼亚|.eg:埃及|.eh:西撒哈拉|.er:厄立特利亚|.es:西班牙|.et:埃塞俄比亚|.fi:芬兰|.fj:斐济|.fk:马尔维那斯群岛|.fm:密克罗尼西亚|.fr:法国|"
        arrstr = arrstr & ".ga:加蓬|.gb:英国|.gd:格林纳达|.ge:乔治亚|.gf:法属圭亚那|.gh:加纳|.gi:直布罗陀|.gl:格陵兰（岛）|.gm:赞比亚|.gn:几内亚|.gp:瓜德罗普|.gq:赤道几内亚|"
        arrstr = arrstr & ".gr:希腊|.gt:危地马拉|.gu:关岛|.gw:几内亚比绍|.gy:圭亚那|.hk:香港|.hn:洪都拉斯|.hr:克罗地亚|.ht:海地|.hu:匈牙利|.id:印度尼西亚|.ie:爱尔兰|.il:以色列|.in:印度|"
        arrstr = arrstr & ".iq:伊拉克|.ir:伊朗|.is:冰岛|.it:意大利|.jm:牙买加|.jo:约旦|.jp:曰本|.ke:肯尼亚|.kh:柬埔寨|.km:科摩罗群岛|.kp:北朝鲜|.kr:韩国|.kw:科威特|.ky:开曼群岛|"
        arrstr = arrstr & ".kz:哈萨克斯坦|.la:老挝|.lb:黎巴嫩|.lc:圣路西亚|.li:列支敦士登|.lk:斯里兰卡|.lr:利比里亚|.ls:莱索托|.lt:立陶宛|.lu:卢森堡|.lv:拉托维亚|"
        arrstr = arrstr & ".ly:利比亚|.ma:摩洛哥|.mc:摩纳哥|.md:摩尔多瓦|.me:黑山|.mg:马达加斯加|.mh:马绍尔群岛|.ml:马里|.mn:蒙古|.mo:澳门|.mp:南马利亚那群岛|"
        arrstr = arrstr & ".mq:马提尼克岛|.mr:毛里塔尼亚|.ms:蒙特塞拉特克岛|.mt:马耳他|.mu:毛里求斯|.mv:马尔代夫|.mw:马拉维|.mx:墨西哥|.my:马来西亚|.mz:莫桑比克|"
        arrstr = arrstr & ".na:纳米比亚|.nc:新喀里多尼亚岛|.ne:尼日尔|.ng:尼日利亚|.ni:尼加拉瓜|.nl:荷兰|.no:挪威|.np:尼泊尔|.nr:瑙鲁|.nu:纽埃岛|.nz:新西兰|.om:阿曼|"
        arrstr = arrstr & ".pa:巴拿马|.pe:秘鲁|.pf:法属玻利尼西亚|.pg:巴布亚新几内亚|.ph:菲律宾|.pk:巴基斯坦|.pl:波兰|.pr:波多黎哥|.pt:葡萄牙|.py:巴拉圭|.qa:卡塔尔|"
        arrstr = arrstr & ".re:留尼汪岛|.ro:罗马尼亚|.rs:塞尔维亚|.ru:俄罗斯|.rw:卢旺达|.sa:沙特阿拉伯|.sb:所罗门群岛|.sc:塞舌尔|.sd:苏丹|.se:瑞典|.sg:新加坡|"
        arrstr = arrstr & ".sh:圣赫勒拿岛|.si:斯洛文尼亚|.sj:斯瓦巴德群岛|.sk:斯洛伐克|.sl:塞拉利昂|.sm:圣马力诺|.sn:塞内加尔|.so:索马里|.sr:苏里南|"
        arrstr = arrstr & ".st:圣多美岛和普林西比岛|.su:苏联（前）|.sv:萨尔瓦多|.sy:叙利亚|.sz:斯威士兰|.td:乍得|.tg:多哥|.th:泰国|.tj:塔吉克斯坦|.tk:托克劳群岛|"
        arrstr = arrstr & ".tm:土库曼斯坦|.tn:突尼斯|.to:汤加|.tp:东帝汶岛|.tr:土耳其|.tt:特立尼达和多巴哥|.tw:台湾|.tz:坦桑尼亚|.ua:乌克兰|.ug:乌干达|.uk:英国|"
        arrstr = arrstr & ".us:美国|.uy:乌拉圭|.uz:乌兹别克斯坦|.va:梵蒂冈|.ve:委内瑞拉|.vg:维京岛（英）|.vi:维京岛（美）|.vn:越南|.wf:瓦利斯群岛|.ws:萨摩亚群岛|"
        arrstr = arrstr & ".ye:也门|.yu:南斯拉夫|.za:南非|.zm:赞比亚|.zr:扎伊尔|.zw:津巴布韦|"
        ' Splitting on "|" leaves empty entries at both ends, and these never contain the search
        ' key.
        Entries = Split(arrstr, "|")
        domaintemp = "." & domaintemp & ":"
        For Item As Integer = 0 To UBound(Entries)
            If InStr(Entries(Item), domaintemp) <> 0 Then
                ' Replace removes only the key, leaving the description that follows it.
                Explain = Replace(Entries(Item), domaintemp, "")
                Exit For
            End If
        Next
        If Explain <> "" Then
            DoExplainD = Explain
        Else
            DoExplainD = "暂无说明"
        End If
    End Function

#End Region

#Region "Get Suffix"

    ''' <summary>
    ''' Lists the labels of WhoisTable in table order, with a "|" before each and none at the end.
    ''' Only labels of two to four word characters match, so longer ones such as "museum" and
    ''' "travel" are left out.
    ''' </summary>
    Public Function SuffStr() As String
        Dim mResult As String = ""
        Dim pattern As String
        pattern = "\|\w{2,4}\,"
        Dim reg As New Regex(pattern)
        Dim Matchcoll As MatchCollection

        Matchcoll = reg.Matches(WhoisTable)
        For i = 0 To Matchcoll.Count - 1
            ' Each match looks like "|com,". After joining with "," and deleting every comma,
            ' "|com," and "|cn," become "|com|cn".
            mResult = mResult & "," & Matchcoll.Item(i).Value
        Next
        mResult = LCase(mResult)
        mResult = Replace(mResult, "\", "")
        mResult = Replace(mResult, ",", "")
        mResult = Trim(mResult)
        SuffStr = mResult
    End Function

#End Region

End Class
