' PENDING (cmds helper): a minimal frmETS_Profile so that App.WindowInterop (which holds the open
' profile window) builds before the profile window comes into the build. The lead drops this file
' when frmETS_Profile is in.

Partial Public Class frmETS_Profile
    Inherits System.Windows.Forms.Form
End Class

' PENDING (cmds helper): the raster calculator dialog as ETSRasterCalc names it, so the command
' builds while frmETG_RasterCalc waits for its own issue. The lead drops this when it is in.
Partial Public Class frmETG_RasterCalc
    Inherits System.Windows.Forms.Form
End Class
