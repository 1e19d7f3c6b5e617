' PENDING (cmds helper): the raster calculator dialog as ETSRasterCalc names it, so the command
' builds while frmETG_RasterCalc waits for its own issue. The lead drops this when it is in.
Partial Public Class frmETG_RasterCalc
    Inherits System.Windows.Forms.Form
End Class
