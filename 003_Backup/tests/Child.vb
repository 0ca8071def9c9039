Imports System.Reflection
Imports Backup

''' <summary>
''' The child process of RecoverTests: Backup's start (frmMain.LoadFromRegistry), then frmRecover
''' with one button clicked. A timer answers the dialogs: the folder dialog gets args(1), every
''' message box is printed and answered Yes, and frmCloudRecover's Recover is clicked once, as is
''' frmInternalSelect's OK with its first (newest) backup selected.
''' </summary>
Module Child
    Private CloudClicked, InternalClicked As Boolean

    Sub Main(args() As String)
        frmMain.LoadFromRegistry()
        Dim f As New frmRecover
        Dim t As New Timer With {.Interval = 200, .Enabled = True}
        AddHandler t.Tick, Sub() Answer(args.Last())
        AddHandler f.Shown, Sub()
                                CType(f.Controls(args(0)), Button).PerformClick()
                                f.Close()
                            End Sub
        Application.Run(f)
    End Sub

    Private Sub Answer(folder As String)
        Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
        For Each d As Form In Application.OpenForms.Cast(Of Form).ToList()
            Dim text = d.GetType().GetField("msgbox_text", flags)    ' Mono's message box
            Dim owner = d.GetType().GetField("owner", flags)         ' a common dialog's form
            If text IsNot Nothing Then
                Console.WriteLine(text.GetValue(d))
                d.DialogResult = DialogResult.Yes
            ElseIf owner IsNot Nothing AndAlso TypeOf owner.GetValue(d) Is FolderBrowserDialog Then
                CType(owner.GetValue(d), FolderBrowserDialog).SelectedPath = folder
                d.DialogResult = DialogResult.OK
            ElseIf TypeOf d Is frmCloudRecover And Not CloudClicked Then
                CloudClicked = True
                ' Posted: a message box opened inside a Tick would get no more ticks.
                d.BeginInvoke(New MethodInvoker(AddressOf CType(d.Controls("btnRecover"), Button).PerformClick))
            ElseIf TypeOf d Is frmInternalSelect And Not InternalClicked Then
                InternalClicked = True
                CType(d.Controls("lvFiles"), ListView).Items(0).Selected = True
                d.BeginInvoke(New MethodInvoker(AddressOf CType(d.Controls("btnOK"), Button).PerformClick))
            End If
        Next
    End Sub
End Module
