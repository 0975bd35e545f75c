' TEMPORARY placeholder, to be replaced by the real form
Public Class frmPrinterSetup
    Inherits Form
    Friend btnOk, btnCancel As Button
End Class
