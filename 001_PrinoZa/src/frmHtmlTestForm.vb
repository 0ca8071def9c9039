''' <summary>
''' Renders a fixed HTML demo page in a WebBrowser control and lets a button read a field back from
''' it. While the page head is being built, the load handler reads the tform rows whose idcode
''' matches the encrypted "tclientdetails" code and parses each one into a DatabaseForm with its own
''' FormList. The button works only after the control has parsed DocumentText into a Document.
''' </summary>
Public Class frmHtmlTestForm
    Private Sub frmHtmlTestForm_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim htmlString As String = "<!DOCTYPE HTML>"
        htmlString += "<html lang = 'en'>"
        htmlString += "<head>"
        htmlString += "<title>formDemo.html</title>"
        htmlString += "<meta charset='UTF-8'/>"
        htmlString += "<meta http-equiv='X-UA-Compatible' content='IE=edge' />"

        SelQuery("SELECT * FROM tform WHERE idcode='" + InputEncrypt("tclientdetails", 2, False) + "'", 0, 0, True)
        ' The loop runs while slsGetRow(0) returns a true value; the InputGet calls inside it read
        ' fields of that current row.
        Do While CBool(slsGetRow(0))
            Dim DF As New DatabaseForm

            DF.Data = InputGet("data", 2, True, 0)
            DF.IDCode = InputGet("idcode", 2, False, 0)
            ' Val yields 0 for text without a leading number, so a blank or non-numeric type
            ' becomes FormType 0 rather than raising an error.
            DF.FormType = CInt(Val(InputGet("type", 2, False, 0)))
            DF.FormName = InputGet("formname", 2, False, 0)
            DF.WritePermission = InputGet("write", 2, False, 0)
            DF.ReadPermission = InputGet("read", 2, False, 0)
            DF.ClientFields = InputGet("cfields", 2, False, 0)

            DF.fList = New FormList
            ' Each FormList is built from the row's Data field, so its contents depend on that
            ' stored text.
            DF.fList.LoadData(DF.Data)

        Loop

        htmlString += "</head>"
        htmlString += "<body>"
        htmlString += "<h1>Form Demo</h1>"
        htmlString += "<form>"
        htmlString += "<fieldset>"
        htmlString += "<legend>Text input</legend>"

        htmlString += "<p>"
        htmlString += "<label>Text box</label>"
        htmlString += "<input type=""text"" id=""myText"" value=""text here"" />"

        htmlString += "</p>"

        htmlString += "<p>"
        htmlString += "<label>Password</label>"
        htmlString += "<input type='password' id='myPwd' value='secret' />"

        htmlString += "</p>"

        htmlString += "<p>"
        htmlString += "<label>Text Area</label>"
        ' The keypress handler rejects further typed keys once the text length reaches 1000
        ' characters.
        htmlString += "<textarea  name='question' id='101' cols='100' rows='8' maxlength='500px' onKeyPress='return ( this.value.length < 1000 );'></textarea>"
        htmlString += "</p>"


        htmlString += "</fieldset>"
        htmlString += "</form>"
        htmlString += "</body>"
        htmlString += "</html>"
        WebBrowser1.DocumentText = htmlString
    End Sub


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' Document is Nothing until the browser has loaded DocumentText, and GetElementById
        ' returns Nothing when no element has that id, so either case simply returns without a
        ' message.
        If WebBrowser1.Document Is Nothing Then Return
        Dim element As HtmlElement = WebBrowser1.Document.GetElementById("myText")
        If element Is Nothing Then Return
        Dim value As String = element.GetAttribute("value")

        MessageBox.Show("Here is the value: " & value)
    End Sub
End Class
