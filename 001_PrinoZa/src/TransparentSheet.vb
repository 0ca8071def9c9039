''' <summary>
''' A container control created with the Opaque style and the WS_EX_TRANSPARENT extended window
''' style, so it paints no background of its own, has no auto scaling and is skipped by Tab.
''' </summary>
Public Class TransparentSheet
    Inherits ContainerControl
    Const WS_EX_TRANSPARENT As Short = &H20S

    Sub New()
        SetStyle(ControlStyles.Opaque, True)
        UpdateStyles()

        AutoScaleMode = System.Windows.Forms.AutoScaleMode.None

        TabStop = False

    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        <Security.Permissions.SecurityPermission(Security.Permissions.SecurityAction.LinkDemand, UnmanagedCode:=True)> Get
            Dim cp As CreateParams = MyBase.CreateParams
            cp.ExStyle = cp.ExStyle Or WS_EX_TRANSPARENT
            Return cp
        End Get
    End Property

End Class
