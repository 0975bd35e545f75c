' TEMPORARY placeholder, to be replaced by the real form
Public Class frm3DConnexionSetup
    Inherits Form
    Friend btnOk, btnCancel, btnApply, btnDefaults As Button
    Friend sldAxis1, sldAxis2, sldAxis3, sldAxis4, sldAxis5 As TrackBar
End Class
