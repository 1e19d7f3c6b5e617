' Minimal placeholders, written only so the GP part builds before the profile window's helper brings
' frmETS_Profile and ProfileOptions in; the lead reconciles them at merge.

Partial Public Class frmETS_Profile
    Public ReadOnly Property pPolyline As Object
End Class
