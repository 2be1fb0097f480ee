' Reads and writes one XML file whose path, and the tag name used by GetXmlByLine, are fixed at
' construction. XML_Create must run first: it loads the file into the shared XmlDoc, or writes a
' new empty Root document if loading fails. GetElement and SaveElement work on that in-memory
' XmlDoc, and XML_Insert reloads it from disk before appending. XML_delete and XML_Edit load their
' own copy, match Root's children by their "id" attribute and save back. GetXmlByLine scans the
' raw text and reports its result only through the MyEvents event.
Imports System.Xml

Public Class CSysXML
    Private XmlDoc As New XmlDocument '定义xml文档
    Public XmlFile As String
    ''' <summary>
    ''' Tag name searched by GetXmlByLine; the constructor always replaces this default.
    ''' </summary>
    Private NowLab As String = "string"
    Event MyEvents(ByVal re As String)
    Sub New(ByVal File As String, ByVal tab As String)
        XmlFile = File
        NowLab = tab
    End Sub
    Public Function XML_Create() As Boolean
        Try
            XmlDoc.Load(XmlFile)
            Return True
        Catch ex As Exception
            '建立xml文档头，如<?xml version="1.0" encoding="utf-8" ?> 
            Dim sWriter As New XmlTextWriter(XmlFile, System.Text.Encoding.UTF8)
            sWriter.WriteStartDocument()

            '建立根结点，<Root>
            sWriter.WriteStartElement("Root")

            '关闭根结点
            sWriter.WriteEndElement()
            sWriter.WriteEndDocument()

            '关闭xml文档
            sWriter.Flush()
            sWriter.Close()
            Return False
        End Try
    End Function
    Public Function XML_Insert(ByVal Root As String, ByVal strName As String, ByVal Src As String, ByVal SrcStr As String, ByVal strValue As String)
        Try
            ' Reloading discards any XmlDoc changes that were not yet saved.
            XmlDoc.Load(XmlFile)

            ' Root is an XPath expression. If nothing matches, Element is Nothing, AppendChild
            ' throws and the function returns False.
            Dim Element As XmlNode = XmlDoc.SelectSingleNode(Root)

            '建立元素
            Dim strlab As XmlElement = XmlDoc.CreateElement(strName)

            '添加属性
            If Src <> "" Then
                strlab.SetAttribute(Src, SrcStr)
            End If
            strlab.InnerText = strValue
            Element.AppendChild(strlab)

            '添加完节点后，保存 
            XmlDoc.Save(XmlFile)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
    Public Function XML_delete(ByVal ID As String)
        Try
            If ID = "" Then
                MsgBox("请选择设置")
                Return False
            End If
            Dim xml As XmlDocument = New XmlDocument
            xml.Load(Me.XmlFile)
            Dim branchNodes As XmlNodeList = xml.SelectSingleNode("Root").ChildNodes
            ' A non-element child of Root, such as a comment, makes CType throw and ends in the
            ' failure message.
            For Each eachNode As XmlNode In branchNodes
                Dim element As XmlElement = CType(eachNode, XmlElement)
                ' GetAttribute gives "" when "id" is absent, so elements without an id never
                ' match, because an empty ID was rejected above.
                If element.GetAttribute("id") = ID Then
                    element.ParentNode.RemoveChild(element)
                End If
            Next
            xml.Save(Me.XmlFile)
            Return True
        Catch ex As Exception
            MsgBox("信息删除失败")
            Return False
        End Try
    End Function
    Public Function XML_Edit(ByVal ID As String)
        Try
            If ID = "" Then
                MsgBox("请选择设置")
                Return False
            End If
            Dim xml As XmlDocument = New XmlDocument
            xml.Load(Me.XmlFile)
            Dim branchNodes As XmlNodeList = xml.SelectSingleNode("Root").ChildNodes
            For Each eachNode As XmlNode In branchNodes
                Dim element As XmlElement = CType(eachNode, XmlElement)
                If element.GetAttribute("id") = ID Then
                    ' A matching element without a str_name child throws here, so the function
                    ' returns False.
                    element.SelectSingleNode("str_name").InnerText = "CBA"

                End If
            Next
            xml.Save(Me.XmlFile)
            Return True
        Catch ex As Exception
            MsgBox("信息删除失败")
            Return False
        End Try
    End Function
    Public Sub GetXmlByLine()
        Try
            '取XML中所有 NowLab？的内容，命名空间为 System.Text.RegularExpressions
            Dim tt As String = "<" & NowLab & ">"
            Dim et As String = "</" & NowLab & ">"
            ' With NowLab "string" the pattern is "<string>.*</string>". The "." does not cross
            ' line breaks, so only elements written on one line match.
            Dim app As String = tt & ".*" & et
            Dim tem As String = ""

            Dim R As New System.Text.RegularExpressions.Regex(LCase(app))
            Dim Rec As System.Text.RegularExpressions.MatchCollection = R.Matches(IO.File.ReadAllText(XmlFile))
            ' The last match wins. With no match, i is -1, Item throws, the exception is swallowed
            ' and no event is raised.
            Dim i As Integer = Rec.Count - 1
            tem = Rec.Item(i).Value
            tem = Replace(Replace(tem, tt, ""), et, "")

            RaiseEvent MyEvents(tem)
        Catch ex As Exception

        End Try
    End Sub
  
    Public Function GetElement(ByVal node As String, ByVal element As String) As String ' 获取节点的值
        Try
            ' "//" finds the first element named node anywhere in the document. A missing node or
            ' child leaves Nothing, and reading it throws.
            Dim tt As XmlNode = XmlDoc.SelectSingleNode("//" & node)
            Dim e As XmlNode = tt.SelectSingleNode(element)
            Return e.InnerText
        Catch ex As Exception
            MsgBox(ex.Message)
            ' Adds an empty child under the first matching node and returns "$" as a marker.
            ' XML_Insert reloads XmlDoc, so unsaved in-memory edits are lost.
            XML_Insert("//" & node, element, "", "", "")
            Return "$"
        End Try
    End Function
    Public Function SaveElement(ByVal node As String, ByVal element As String, ByVal val As String) As Boolean
        ' Any failure, including a missing node or a failed save, jumps to SaveErr and returns False.
        On Error GoTo SaveErr
        ' Unlike GetElement, a missing child is not created. Saving writes the whole in-memory
        ' XmlDoc.
        Dim tt As XmlNode = XmlDoc.SelectSingleNode("//" & node)
        Dim e As XmlNode = tt.SelectSingleNode(element)
        e.InnerText = val
        XmlDoc.Save(XmlFile)
        Return True
SaveErr:
        Return False
    End Function

End Class
