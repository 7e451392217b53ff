' Stand-in for the RenleTro.Windows.Forms library: BigMessageBox, a modal message box in big type
' for a touch screen, and FormValidator, a regular-expression check of a control's text on every
' change.
Imports System.Drawing
Imports System.Text.RegularExpressions
Imports System.Windows.Forms

Namespace RenleTro.Windows.Forms

    Public NotInheritable Class BigMessageBox

        ''' <summary>
        ''' Shows the text in a modal box with the buttons of Buttons, the default one focused
        ''' (Enter presses it), and returns the result of the button pressed. Escape and the close
        ''' box answer Cancel, or OK when OK is the only button.
        ''' </summary>
        Public Shared Function Show(Text As String, Caption As String, Buttons As MessageBoxButtons, Icon As MessageBoxIcon,
                                    DefaultButton As MessageBoxDefaultButton) As DialogResult
            Dim results As DialogResult()
            Select Case Buttons
                Case MessageBoxButtons.OKCancel : results = {DialogResult.OK, DialogResult.Cancel}
                Case MessageBoxButtons.YesNo : results = {DialogResult.Yes, DialogResult.No}
                Case MessageBoxButtons.YesNoCancel : results = {DialogResult.Yes, DialogResult.No, DialogResult.Cancel}
                Case MessageBoxButtons.RetryCancel : results = {DialogResult.Retry, DialogResult.Cancel}
                Case MessageBoxButtons.AbortRetryIgnore : results = {DialogResult.Abort, DialogResult.Retry, DialogResult.Ignore}
                Case Else : results = {DialogResult.OK}
            End Select
            Dim sysIcon As Icon = Nothing
            Select Case Icon
                Case MessageBoxIcon.Error : sysIcon = SystemIcons.Error
                Case MessageBoxIcon.Question : sysIcon = SystemIcons.Question
                Case MessageBoxIcon.Exclamation : sysIcon = SystemIcons.Exclamation
                Case MessageBoxIcon.Information : sysIcon = SystemIcons.Information
            End Select

            Const Pad As Integer = 24, BtnW As Integer = 200, BtnH As Integer = 80, IconSize As Integer = 64
            Using f As New Form With {.Text = Caption, .FormBorderStyle = FormBorderStyle.FixedDialog, .MinimizeBox = False,
                                      .MaximizeBox = False, .ShowInTaskbar = False, .TopMost = True,
                                      .StartPosition = FormStartPosition.CenterScreen, .Font = New Font("Tahoma", 20.25F)}
                Dim textLeft = Pad
                If sysIcon IsNot Nothing Then
                    f.Controls.Add(New PictureBox With {.Image = sysIcon.ToBitmap(), .SizeMode = PictureBoxSizeMode.StretchImage,
                                                        .Bounds = New Rectangle(Pad, Pad, IconSize, IconSize)})
                    textLeft += IconSize + Pad
                End If
                Dim textSize = TextRenderer.MeasureText(If(Text, ""), f.Font, New Size(900, 0), TextFormatFlags.WordBreak)
                Dim textHeight = Math.Max(textSize.Height, If(sysIcon Is Nothing, 0, IconSize))
                f.Controls.Add(New Label With {.Text = Text, .TextAlign = ContentAlignment.MiddleLeft,
                                               .Bounds = New Rectangle(textLeft, Pad, textSize.Width + 8, textHeight)})
                Dim rowWidth = results.Length * (BtnW + Pad) - Pad
                Dim width = Math.Max(textLeft + textSize.Width + 8 + Pad, rowWidth + 2 * Pad)
                Dim top = Pad + textHeight + Pad
                Dim btns As New List(Of Button)
                For i = 0 To results.Length - 1
                    Dim b As New Button With {.Text = results(i).ToString(), .DialogResult = results(i),
                                              .Bounds = New Rectangle(width - Pad - rowWidth + i * (BtnW + Pad), top, BtnW, BtnH)}
                    btns.Add(b)
                    f.Controls.Add(b)
                    If results(i) = DialogResult.Cancel Then f.CancelButton = b
                Next
                If results.Length = 1 Then f.CancelButton = btns(0)
                f.ControlBox = f.CancelButton IsNot Nothing
                Dim def = If(DefaultButton = MessageBoxDefaultButton.Button3, 2, If(DefaultButton = MessageBoxDefaultButton.Button2, 1, 0))
                def = Math.Min(def, btns.Count - 1)
                f.AcceptButton = btns(def)
                f.ActiveControl = btns(def)
                f.ClientSize = New Size(width, top + BtnH + Pad)
                Dim result = f.ShowDialog(Form.ActiveForm)
                ' Closing the window answers as Escape would.
                If result = DialogResult.Cancel AndAlso f.CancelButton IsNot Nothing Then result = DirectCast(f.CancelButton, Button).DialogResult
                Return result
            End Using
        End Function
    End Class

    Public Delegate Sub ControlValidatedEventHandler(sender As Control, value As Boolean)

    ''' <summary>
    ''' Checks each registered control's text against its pattern whenever the text changes,
    ''' marks a failing control with its message and raises ControlValidated with the outcome.
    ''' </summary>
    Public Class FormValidator
        Private Class Rule
            Public Message As String
            Public Pattern As Regex
            Public Required As Boolean
            Public Valid As Boolean
        End Class

        Private ReadOnly mRules As New Dictionary(Of Control, Rule)
        Private ReadOnly mErrors As New ErrorProvider With {.BlinkStyle = ErrorBlinkStyle.NeverBlink}
        Public Event ControlValidated As ControlValidatedEventHandler

        ''' <summary>
        ''' Registers the control and checks it at once. Empty text passes only when Required is
        ''' False; any other text must match Pattern.
        ''' </summary>
        Public Sub AddCustomRegEx(Control As Control, Message As String, Pattern As String, Required As Boolean)
            If Not mRules.ContainsKey(Control) Then AddHandler Control.TextChanged, AddressOf Control_TextChanged
            mRules(Control) = New Rule With {.Message = Message, .Pattern = New Regex(Pattern), .Required = Required}
            Check(Control)
        End Sub

        ''' <summary>The outcome of the control's last check; True for a control not registered.</summary>
        Public Function IsControlValid(Control As Control) As Boolean
            Dim r As Rule = Nothing
            Return Not mRules.TryGetValue(Control, r) OrElse r.Valid
        End Function

        Private Sub Control_TextChanged(sender As Object, e As EventArgs)
            Check(DirectCast(sender, Control))
        End Sub

        Private Sub Check(c As Control)
            Dim r = mRules(c)
            r.Valid = If(c.Text.Length = 0, Not r.Required, r.Pattern.IsMatch(c.Text))
            mErrors.SetError(c, If(r.Valid, "", r.Message))
            RaiseEvent ControlValidated(c, r.Valid)
        End Sub
    End Class

End Namespace
