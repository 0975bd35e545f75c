''' <summary>
''' Shows a progress bar from 0 to 100 with a message line, centred over frmMain. Setting Message or
''' Value redraws the label, and each "%" in the message becomes the current value with " %"
''' appended. Cancel only sets the shared CancelOperation flag for the caller to check.
''' </summary>
Public Class frmProgress
   Private strMessage As String
   Private pbValue As Single

   Private Sub FrmProgress_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Me.Left = frmMain.Left + (frmMain.Width / 2) - (Me.Width / 2)
      Me.Top = frmMain.Top + (frmMain.Height / 2) - (Me.Height / 2)

      ApplyThemeColors()
   End Sub


   Private Sub FrmProgress_Shown(sender As Object, e As EventArgs) Handles MyBase.Shown
      pbProgress.Value = 0
      pbProgress.Maximum = 100
      Call UpdateMessage()

      Me.TopMost = True
   End Sub

   Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
      CancelOperation = True
   End Sub

   Public Property Message As String
      Get
         Return strMessage
      End Get
      Set(value As String)
         strMessage = value
         Call UpdateMessage()
      End Set
   End Property

   Public Property Value As Single
      Get
         Return pbValue
      End Get
      Set(value As Single)
         pbValue = value
         ' Values above 100 are capped, and the Single is rounded to the bar's integer value.
         pbProgress.Value = 100
         If pbValue > 100 Then
            pbProgress.Value = 100
         Else
            pbProgress.Value = pbValue
         End If
         Call UpdateMessage()
      End Set
   End Property

   Private Sub UpdateMessage()
      Dim strDisplay As String

      If strMessage.Contains("%") Then
         ' A message "Loading %" with Value 42 displays "Loading 42 %".
         strDisplay = Replace(strMessage, "%", pbValue) & " %"
      Else
         strDisplay = strMessage
      End If
      lblAction.Text = strDisplay
      ' Refresh repaints at once, so the text updates even while the calling code keeps the UI
      ' thread busy.
      Refresh()
   End Sub
End Class
