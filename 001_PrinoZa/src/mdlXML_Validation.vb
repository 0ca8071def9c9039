' Validates XML files against an XSD and fills combo boxes from the DEX reference data.
' XmlValidationErrorBuilder collects error-severity events from either XmlDocument.Validate or a
' validating XmlReader and formats them into one message. LoadValidatedXmlDocument and LoadXml
' wire that same collector into the two routes. TestPopulate and DSSDropDownCombo query reference
' XML with XPath. DSSDropDownCombo reads the already loaded gDEXReferenceData and writes to either
' a ComboBox or a DataGridViewComboBoxColumn.
Imports System.Xml
Imports System.Text
Imports System.Xml.Schema

Module mdlXML_Validation

    Public Class XmlValidationErrorBuilder
        Private _errors As List(Of ValidationEventArgs)

        Public Sub New()
            _errors = New List(Of ValidationEventArgs)()
        End Sub

        Public Sub ValidationEventHandler(ByVal sender As Object, ByVal args As ValidationEventArgs)
            ' Warnings are not stored, so a document that raises only warnings counts as valid.
            If args.Severity = XmlSeverityType.[Error] Then
                _errors.Add(args)
            End If
        End Sub

        ''' <summary>
        ''' Returns Nothing when there are no errors. With two errors it returns the line "The
        ''' following 2 error(s)..." followed by two lines starting "* ".
        ''' </summary>
        Public Function GetErrors() As String
            If _errors.Count <> 0 Then
                Dim builder As New StringBuilder()
                builder.Append("The following ")
                builder.Append(_errors.Count.ToString())
                builder.AppendLine(" error(s) were found while validating the XML document against the XSD:")

                For Each args As ValidationEventArgs In _errors
                    builder.Append("* ")
                    builder.AppendLine(args.Message)
                Next

                Return builder.ToString()
            Else
                Return Nothing
            End If
        End Function
    End Class


    Public Function LoadValidatedXmlDocument(xmlFilePath As String, xsdFilePath As String) As String
        Dim xmlDocument As XmlDocument

        xmlDocument = New XmlDocument()
        ' Load throws on a missing or malformed file, and that exception reaches the caller.
        ' Schema errors found by Validate go to the handler instead of throwing.
        xmlDocument.Load(xmlFilePath)

        'The schema should be passed to the add method as null.  Passing a specific namespace
        'is not supported by this method.
        xmlDocument.Schemas.Add(Nothing, xsdFilePath)

        Dim builder As New XmlValidationErrorBuilder()
        xmlDocument.Validate(AddressOf builder.ValidationEventHandler)

        ' An empty string means valid; any other result is the formatted report.
        Dim DoValidate As String = builder.GetErrors()
        If Not (DoValidate Is Nothing) Then
            Return DoValidate
        End If

        Return ""
    End Function

    Public Sub LoadXml(xmlFilePath As String, xsdFilePath As String)
        Dim settings As New XmlReaderSettings()

        'Same note as above, this parameter is used for XML files with a namespace
        'and should be set to null (aka Nothing in VB).
        settings.Schemas.Add(Nothing, xsdFilePath)
        ' With a handler attached, schema errors are passed to the builder during Read instead of
        ' being thrown.
        settings.ValidationType = ValidationType.Schema

        Dim builder As New XmlValidationErrorBuilder()
        AddHandler settings.ValidationEventHandler, AddressOf builder.ValidationEventHandler

        ' Reading to the end drives the validation, since each node is checked as the reader
        ' passes it.
        Using reader As XmlReader = XmlReader.Create(xmlFilePath, settings)
            While reader.Read()
            End While
        End Using

        Dim temp As String = builder.GetErrors()
    End Sub

    Public Sub TestPopulate()
        Dim xmlDoc As New XmlDocument()
        xmlDoc.Load(gLocalPath + "\DEXReferenceData.xml")
        Dim itemNodes As XmlNodeList = xmlDoc.SelectNodes( _
          "/DEXReferenceData/ReferenceDataItems[@CodeType='AboriginalOrTorresStraitIslanderOrigin']/Item/CodeDescription")
        Dim result As String = ""
        Dim itemNode As XmlNode
        ' Each description is paired with a sibling named CodeValue, found either before or after
        ' it, so the order of elements within Item does not matter.
        For Each itemNode In itemNodes
            result = result & itemNode.InnerText + vbCrLf
            If itemNode.PreviousSibling IsNot Nothing AndAlso itemNode.PreviousSibling.Name = "CodeValue" Then
                result = result + itemNode.PreviousSibling.InnerText + vbCrLf
            ElseIf itemNode.NextSibling.Name = "CodeValue" Then
                result = result + itemNode.NextSibling.InnerText + vbCrLf
            End If
            result += vbCrLf
        Next
        MsgBox(result)
    End Sub

    Public Sub LoadDSS_DropDownCombo(sender As Object, DSSFieldName As String, DSS_RefFieldType As Integer)
        Dim nType As Integer = 1
        On Error Resume Next
        ' The CustomField's cmbEdit combo is filled as type 1, and a failed cast is skipped by
        ' Resume Next.
        DSSDropDownCombo(DirectCast(sender, CustomField).cmbEdit, DSSFieldName, DSS_RefFieldType, nType)
    End Sub

    Public Sub DSSDropDownCombo(sender As Object, DSSFieldName As String, DSS_RefFieldType As Integer, type As Integer)
        On Error Resume Next
        ' Type 1 treats sender as a ComboBox, clearing its items and text. Any other value treats
        ' it as a DataGridViewComboBoxColumn.
        If type = 1 Then
            DirectCast(sender, ComboBox).Items.Clear()
            DirectCast(sender, ComboBox).Text = ""
        Else
            DirectCast(sender, DataGridViewComboBoxColumn).Items.Clear()
        End If
        If Not IsNothing(DSSFieldName) Then
            ' Type 0 lists every CodeDescription whose ReferenceDataItems CodeType equals
            ' DSSFieldName.
            If DSS_RefFieldType = 0 Then
                Dim itemNodes As XmlNodeList = gDEXReferenceData.SelectNodes( _
                   "/DEXReferenceData/ReferenceDataItems[@CodeType='" & DSSFieldName & "']/Item/CodeDescription")
                Dim nCount As Integer = 0

                If type = 1 Then
                    ' AccommodationType gets extra leading entries before the reference items: two
                    ' for a combo, only "Homeless" for a grid column.
                    If (DSSFieldName = "AccommodationType") Then DirectCast(sender, ComboBox).Items.Add("Homeless")
                    If (DSSFieldName = "AccommodationType") Then DirectCast(sender, ComboBox).Items.Add("At risk of Homelessness")
                Else
                    If (DSSFieldName = "AccommodationType") Then DirectCast(sender, DataGridViewComboBoxColumn).Items.Add("Homeless")
                End If

                For Each itemNode As XmlNode In itemNodes
                    If type = 1 Then
                        DirectCast(sender, ComboBox).Items.Add(itemNode.InnerText)
                        ' Resetting the selection after each add leaves the combo's text
                        ' unselected.
                        DirectCast(sender, ComboBox).SelectionStart = 0
                        DirectCast(sender, ComboBox).SelectionLength = 0
                    Else
                        DirectCast(sender, DataGridViewComboBoxColumn).Items.Add(itemNode.InnerText)
                    End If

                    nCount += 1
                Next
            End If
            ' Type 1 handles scoring domains. Each Scores node whose parent's first child text
            ' equals DSSFieldName contributes the second child text of each score, and an empty
            ' text becomes "Score n", so an empty third score reads "Score 3". "AGE" adds nothing.
            If DSS_RefFieldType = 1 Then
                Dim itemNodes As XmlNodeList = gDEXReferenceData.SelectNodes( _
                     "descendant::Domains/Domain/Scores")
                Dim result As String

                For Each itemNode As XmlNode In itemNodes
                    Select Case DSSFieldName
                        Case "AGE"
                        Case Else
                            If itemNode.ParentNode.FirstChild.InnerText = DSSFieldName Then
                                For aa = 0 To itemNode.ChildNodes.Count - 1
                                    result = itemNode.ChildNodes.Item(aa).ChildNodes.Item(1).InnerText
                                    If result.Length = 0 Then
                                        result = "Score " + JStrL(aa + 1)
                                    End If
                                    If type = 1 Then
                                        DirectCast(sender, ComboBox).Items.Add(result)
                                        DirectCast(sender, ComboBox).SelectionStart = 0
                                        DirectCast(sender, ComboBox).SelectionLength = 0
                                    Else
                                        DirectCast(sender, DataGridViewComboBoxColumn).Items.Add(result)
                                    End If
                                Next
                            End If
                    End Select
                Next
            End If
        End If
    End Sub

End Module
