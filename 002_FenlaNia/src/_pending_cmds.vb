' PENDING (cmds helper): a minimal frmETS_Profile so that App.WindowInterop (which holds the open
' profile window) builds before the profile window comes into the build. The lead drops this file
' when frmETS_Profile is in.

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form
End Class
