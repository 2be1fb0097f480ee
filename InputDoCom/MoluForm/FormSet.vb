Namespace MoluForm
    ''' <summary>
    ''' Dresses a form: its title, whether it may be maximized, its icon, its least size and the kind
    ''' of its title-bar controls.
    ''' </summary>
    Public Class FormSet
        ''' <summary>
        ''' Every property reads and writes this form directly, so a value set elsewhere on the form
        ''' shows up here too.
        ''' </summary>
        Private NowForm As Form
        Private CtrlType As FormCtrl.CtlType

        ''' <summary>
        ''' The title, maximize button and title-bar icon are applied to the form at once and stay
        ''' on it, whatever becomes of this object.
        ''' </summary>
        Public Sub New(ByVal f As Form, ByVal CanMax As Boolean, ByVal tit As String, ByVal ShowIco As Boolean)
            NowForm = f
            NowForm.Text = tit
            NowForm.MaximizeBox = CanMax
            NowForm.ShowIcon = ShowIco
        End Sub
        Public Property _SetTit() As String
            Get
                Return NowForm.Text
            End Get
            Set(ByVal value As String)
                NowForm.Text = value
            End Set
        End Property
        Public Property _MinSize() As Size
            Get
                Return NowForm.MinimumSize
            End Get
            Set(ByVal value As Size)
                ' A zero width or height in MinimumSize leaves that side with no lower limit.
                NowForm.MinimumSize = value
            End Set
        End Property
        Public Property _CtrlType() As FormCtrl.CtlType
            Get
                Return CtrlType
            End Get
            Set(ByVal value As FormCtrl.CtlType)
                CtrlType = value
            End Set
        End Property
    End Class

    Public Class FormCtrl
        ''' <summary>
        ''' Since this is its only member, PictureBoxForm is also the default value of any CtlType
        ''' field that is never set.
        ''' </summary>
        Public Enum CtlType
            PictureBoxForm
        End Enum
    End Class
End Namespace
