Partial Public Class frmCustomForm
   Inherits System.Windows.Forms.Form

   ''' <summary>
   ''' These values are set before InitFormCode so that it runs with this form's name, type and ID.
   ''' </summary>
   Public Sub InitFormCode()
      On Error Resume Next
      CustomContainer1.FormName = FormName
      CustomContainer1.FormType = FormType
      CustomContainer1.ID = ID
      CustomContainer1.InitFormCode()
   End Sub

   Public Sub EndClose()
      ' Each failing step is skipped and the rest of the cleanup still runs.
      On Error Resume Next
      'Make sure that the gCopyFromSearch variable is reset
      'to false.
      gCopyFromSearch = False

      If Not Saved = True Then
         'If the form is not OK'ed (saved), then we need to 
         'delete the record we added to the database.
         CustomContainer1.CustomForm1.DeleteServiceRecord()
      End If

      ' Runs whether or not the form was saved, so the reused form starts empty next time.
      CustomContainer1.CustomForm1.DeleteAllFileds()
      SplitContainer1.Panel1.Visible = True


      ' Driven by nIsSaved, not Saved, so group records are updated apart from the delete
      ' decision.
      If Not nIsSaved Then
         UpdateGroupRecord()
      End If

      ' VB And evaluates all three tests. The client form is hidden only for an add that left
      ' gClientID at 0.
      If gEditMode = tEditMode.emAdd And CustomContainer1.CustomForm1.FormType = tCustomFormType.emClientForm And gClientID = 0 Then
         frmClient.Hide()
      End If

   End Sub

   Private Sub frmCustomForm_FormClosing(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
      On Error Resume Next
      ' The close of a showing form is cancelled, so the form stays alive; it is hidden only when
      ' gPreloading is 1 and otherwise stays on screen. Mono also raises Closing when a dialog has
      ' ended by Hide, and enables the owner again only if that close goes through with a result.
      e.Cancel = Visible 'Never unload the form.
      If Not Visible Then DialogResult = DialogResult.Cancel

      If gPreloading = 1 Then
         Me.Hide()
      End If

   End Sub

   Public Sub PopulateComboLink()
      Dim value As String

      ' Links are listed only for a support form outside preloading and, below, outside edit mode.
      If gPreloading = 0 And CustomContainer1.CustomForm1.FormType = tCustomFormType.emSupportForm Then
         If gEditMode <> tEditMode.emEditmode Then
            If gGeneric = 1 Then
               SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt(tCustomFormType.emSupportForm, 2, False) + "' AND generic='" + InputEncrypt(tPosNeg.emPositive, 2, False) + "' ORDER BY formname", 0, 0, True)
            Else 'Generic's not found
               If frmClient.CustomContainer1.CustomForm1.ClientFilterID = 1 Then
                  SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt(tCustomFormType.emSupportForm, 2, False) + "' AND client='" + InputEncrypt(tPosNeg.emPositive, 2, False) + "' ORDER BY formname", 0, 0, True)
               ElseIf frmClient.CustomContainer1.CustomForm1.ClientFilterID = 2 Then
                  SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt(tCustomFormType.emSupportForm, 2, False) + "' AND organization='" + InputEncrypt(tPosNeg.emPositive, 2, False) + "' ORDER BY formname", 0, 0, True)
               ElseIf frmClient.CustomContainer1.CustomForm1.ClientFilterID = 3 Then
                  SelQuery("SELECT * FROM tform WHERE type='" + InputEncrypt(tCustomFormType.emSupportForm, 2, False) + "' AND employee='" + InputEncrypt(tPosNeg.emPositive, 2, False) + "' ORDER BY formname", 0, 0, True)
               End If
            End If

            ' Names and ID codes are appended in step, so ComboBoxFormLink item i matches
            ' ComboIdCodeLinks(i). Nothing is cleared first, so each call adds to what is already
            ' listed.
            Do While slsGetRow(0)
               value = InputGet("write", 2, False, 0)
               ' A form is listed if its write list is empty, "[-1]" or "0", if the user is
               ' read-only or below, or if the list contains this employee's bracketed ID.
               If Len(value) = 0 Or gAccessLevel <= tAccessLevel.emReadOnly _
                     Or InStr(value, "[" + JStrL(gEmployeeID) + "]") > 0 Or value = "[-1]" Or value = "0" Then
                  ComboBoxFormLink.Items.Add(InputGet("formname", 2, False, 0))
                  ComboIdCodeLinks.Add(InputGet("idcode", 2, False, 0))
               End If
            Loop
         End If

      End If

   End Sub

End Class
