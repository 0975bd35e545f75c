' TEMPORARY placeholder, to be replaced by the real form
Public Class frmSplash
    Inherits Form
    Friend cmd1, cmd2, cmd3 As Button
End Class
