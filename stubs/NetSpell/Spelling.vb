' Stand-in for the NetSpell spell checker (NetSpell.SpellChecker): the Spelling component checks
' its Text against Debian's word list /usr/share/dict/words (package wamerican), asks about each
' unknown word in a small dialog and raises ReplacedWord / DeletedWord at the word's index in the
' current Text. Only the members that frmNote uses are here.
Imports System.ComponentModel
Imports System.IO
Imports System.Linq
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace NetSpell.SpellChecker

    Public Class SpellingEventArgs
        Inherits EventArgs
        Public ReadOnly Property Word As String
        Public ReadOnly Property TextIndex As Integer

        Public Sub New(ByVal word As String, ByVal textIndex As Integer)
            Me.Word = word
            Me.TextIndex = textIndex
        End Sub
    End Class

    Public Class ReplaceWordEventArgs
        Inherits SpellingEventArgs
        Public ReadOnly Property ReplacementWord As String

        Public Sub New(ByVal word As String, ByVal textIndex As Integer, ByVal replacementWord As String)
            MyBase.New(word, textIndex)
            Me.ReplacementWord = replacementWord
        End Sub
    End Class

    Public Class Spelling
        Inherits Component

        Private Const WordFile As String = "/usr/share/dict/words"
        Private Shared Words As HashSet(Of String)
        Private Shared ReadOnly WordPattern As New Regex("[\p{L}\d]+('\p{L}+)*")
        Private ReadOnly IgnoredWords As New HashSet(Of String)(StringComparer.OrdinalIgnoreCase)

        Public Event ReplacedWord(ByVal sender As Object, ByVal e As ReplaceWordEventArgs)
        Public Event DeletedWord(ByVal sender As Object, ByVal e As SpellingEventArgs)

        Public Property Text As String = ""

        ''' <summary>Asks about each word of Text that is not in the word list; Text follows the changes.</summary>
        Public Sub SpellCheck()
            If Words Is Nothing Then
                If Not File.Exists(WordFile) Then
                    MessageBox.Show("The word list " & WordFile & " is missing (Debian package wamerican), so nothing can be checked.", "Spell Check")
                    Exit Sub
                End If
                ' The words come from one plain list that is read once and shared by every
                ' instance, with case ignored; NetSpell itself checks against the WordDictionary
                ' of its Dictionary property, which is loaded from its own dictionary file.
                Words = New HashSet(Of String)(File.ReadAllLines(WordFile), StringComparer.OrdinalIgnoreCase)
            End If
            Dim m As Match = WordPattern.Match(Text)
            Do While m.Success
                Dim sWord As String = m.Value, nNext As Integer = m.Index + m.Length
                If Not sWord.Any(AddressOf Char.IsDigit) AndAlso Not Words.Contains(sWord) AndAlso Not IgnoredWords.Contains(sWord) Then
                    Using dlg As New SpellingDialog(sWord, Suggest(sWord))
                        dlg.ShowDialog()
                        Select Case dlg.Choice
                            Case "Replace"
                                Text = Text.Remove(m.Index, sWord.Length).Insert(m.Index, dlg.txtWord.Text)
                                nNext = m.Index + dlg.txtWord.Text.Length
                                RaiseEvent ReplacedWord(Me, New ReplaceWordEventArgs(sWord, m.Index, dlg.txtWord.Text))
                            Case "Delete"
                                Text = Text.Remove(m.Index, sWord.Length)
                                nNext = m.Index
                                RaiseEvent DeletedWord(Me, New SpellingEventArgs(sWord, m.Index))
                            Case "Ignore All"
                                IgnoredWords.Add(sWord)
                            Case "Ignore"
                            Case Else
                                Exit Sub
                        End Select
                    End Using
                End If
                m = WordPattern.Match(Text, nNext)
            Loop
            MessageBox.Show("The spelling check is complete.", "Spell Check")
        End Sub

        ''' <summary>The closest few words of the list by edit distance (same first letter first), among those of about the same length.</summary>
        Private Shared Function Suggest(ByVal sWord As String) As List(Of String)
            Dim sLower As String = sWord.ToLowerInvariant()
            Dim Found = From w In Words Where Math.Abs(w.Length - sWord.Length) <= 2
                        Let d = Distance(sLower, w.ToLowerInvariant()) Where d <= 3
                        Order By d, If(Char.ToLowerInvariant(w(0)) = sLower(0), 0, 1), w Select w
            Dim Shown = Found.Take(8).Select(Function(w) If(Char.IsUpper(sWord(0)), Char.ToUpper(w(0)) & w.Substring(1), w))
            Return Shown.Distinct(StringComparer.OrdinalIgnoreCase).ToList()
        End Function

        ''' <summary>The fewest edits (insert, delete, change, swap of two neighbours) that turn a into b.</summary>
        Private Shared Function Distance(ByVal a As String, ByVal b As String) As Integer
            Dim d(a.Length, b.Length) As Integer
            For i As Integer = 0 To a.Length : d(i, 0) = i : Next
            For j As Integer = 0 To b.Length : d(0, j) = j : Next
            For i As Integer = 1 To a.Length
                For j As Integer = 1 To b.Length
                    Dim nCost As Integer = If(a(i - 1) = b(j - 1), 0, 1)
                    d(i, j) = Math.Min(Math.Min(d(i - 1, j) + 1, d(i, j - 1) + 1), d(i - 1, j - 1) + nCost)
                    If i > 1 AndAlso j > 1 AndAlso a(i - 1) = b(j - 2) AndAlso a(i - 2) = b(j - 1) Then d(i, j) = Math.Min(d(i, j), d(i - 2, j - 2) + 1)
                Next
            Next
            Return d(a.Length, b.Length)
        End Function
    End Class

    ''' <summary>Shows an unknown word with its suggestions; Choice is the caption of the button pressed.</summary>
    Friend Class SpellingDialog
        Inherits Form
        Friend ReadOnly txtWord As New TextBox With {.Left = 12, .Top = 30, .Width = 230}
        Friend Choice As String = "Cancel"

        Public Sub New(ByVal sWord As String, ByVal Suggestions As List(Of String))
            Text = "Spell Check"
            FormBorderStyle = FormBorderStyle.FixedDialog
            MaximizeBox = False
            MinimizeBox = False
            ShowInTaskbar = False
            StartPosition = FormStartPosition.CenterParent
            ClientSize = New Drawing.Size(360, 215)
            Dim lstSuggestions As New ListBox With {.Left = 12, .Top = 60, .Width = 230, .Height = 145}
            lstSuggestions.Items.AddRange(Suggestions.ToArray())
            AddHandler lstSuggestions.SelectedIndexChanged, Sub() txtWord.Text = CStr(lstSuggestions.SelectedItem)
            AddHandler lstSuggestions.DoubleClick, Sub() Answer("Replace")
            txtWord.Text = sWord
            If Suggestions.Count > 0 Then lstSuggestions.SelectedIndex = 0
            Controls.Add(New Label With {.Left = 12, .Top = 10, .Width = 336, .Text = "Not in the dictionary: " & sWord})
            Controls.Add(txtWord)
            Controls.Add(lstSuggestions)
            Dim sCaptions() As String = {"Replace", "Ignore", "Ignore All", "Delete", "Cancel"}
            For i As Integer = 0 To sCaptions.Length - 1
                Dim sCaption As String = sCaptions(i)
                Dim btn As New Button With {.Left = 256, .Top = 29 + i * 34, .Width = 92, .Text = sCaption}
                AddHandler btn.Click, Sub() Answer(sCaption)
                Controls.Add(btn)
                If i = 0 Then AcceptButton = btn
                If i = 4 Then CancelButton = btn
            Next
        End Sub

        Private Sub Answer(ByVal sCaption As String)
            Choice = sCaption
            Close()
        End Sub
    End Class

End Namespace
