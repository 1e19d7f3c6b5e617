' Stand-in for the outside expression parser muWrapper: a variable that Parser.DefineVar binds to a
' name. The caller sets Value (for instance once per raster cell) and Parser.Eval reads it then.

Public Class ParserVariable

    ''' <summary>The number the bound name stands for at the next Eval.</summary>
    Public Property Value As Double

End Class
