' Creates the engine's COM classes that FenlaNia names by ProgId (CreateObject in App code, e.g.
' ClassBreaksHelper's legend colour ramp). Mono keeps no ProgId registry, so a ProgId
' "Assembly.Class" is first looked up as that class in that assembly; anything else goes to the
' Visual Basic runtime's CreateObject.
Namespace Global.App
    Module ProgIdObjects
        Public Function CreateObject(ByVal progId As String, Optional ByVal serverName As String = "") As Object
            Dim dot As Integer = progId.IndexOf("."c)
            Dim t As Type = If(dot > 0, Type.GetType(progId & ", " & progId.Substring(0, dot), False), Nothing)
            If t IsNot Nothing Then Return Activator.CreateInstance(t)
            Return Microsoft.VisualBasic.Interaction.CreateObject(progId, serverName)
        End Function
    End Module
End Namespace
