' TEMPORARY placeholder, to be replaced by the real form
Public Class FrmNLMSetup
    Inherits Form
    Friend btnOk, btnCancel As Button
End Class
