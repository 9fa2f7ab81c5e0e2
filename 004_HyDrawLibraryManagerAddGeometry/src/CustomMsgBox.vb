''' <summary>
''' A Yes/No message box with a "do not ask again" check box. ShowDialog returns Yes or No;
''' ShowMsgBox turns False once the check box is ticked.
''' </summary>
Public Class CustomMsgBox
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MaximumSize with height 0 caps only the width, so a long message wraps at 380 pixels and
    ''' grows downward; the layout below is built from its PreferredSize.
    ''' </summary>
    Private lblMessage As New Label With {.AutoSize = True, .MaximumSize = New Size(380, 0), .Location = New Point(12, 12)}
    Private cbDoNotAsk As New CheckBox With {.AutoSize = True}
    ''' <summary>
    ''' Setting DialogResult on each button makes a click close the dialog and hand that result to
    ''' ShowDialog without any click handler.
    ''' </summary>
    Private butYes As New Button With {.DialogResult = DialogResult.Yes}
    Private butNo As New Button With {.DialogResult = DialogResult.No}

    Public Sub New(ByVal Caption As String, ByVal Message As String, ByVal CheckBoxText As String, ByVal Buttons As MsgBoxStyle)
        Dim oResManager As New VestLocalization.ResManager
        Text = Caption
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        ShowInTaskbar = False
        lblMessage.Text = Message
        cbDoNotAsk.Text = CheckBoxText
        butYes.Text = oResManager.GetString("Yes")
        butNo.Text = oResManager.GetString("No")
        Controls.AddRange(New Control() {lblMessage, cbDoNotAsk, butYes, butNo})
        ' Everything below the message is placed from its height: a 40-pixel message puts the
        ' check box at 64, the buttons at 94 and the client height at 129.
        Dim iTop As Integer = lblMessage.PreferredSize.Height + 24
        cbDoNotAsk.Location = New Point(12, iTop)
        butYes.Location = New Point(230, iTop + 30)
        butNo.Location = New Point(315, iTop + 30)
        ClientSize = New Size(404, iTop + 65)
        ' Enter answers Yes and Esc answers No.
        AcceptButton = butYes
        CancelButton = butNo
    End Sub

    ''' <summary>
    ''' Read after ShowDialog; it is True until the user ticks the check box.
    ''' </summary>
    Public ReadOnly Property ShowMsgBox() As Boolean
        Get
            Return Not cbDoNotAsk.Checked
        End Get
    End Property

End Class
