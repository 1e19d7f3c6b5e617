Imports FenlaNia
Namespace Global.App
Friend Module ExpressionEvaluator
	''' <summary>
	''' Each variable object is created once, when the module is first used, and the same instance
	''' is kept for all later access.
	''' </summary>
	Private m_parserVar1 As New muWrapper.ParserVariable()
	Private m_parserVar2 As New muWrapper.ParserVariable()
	Private m_parserVar3 As New muWrapper.ParserVariable()
	Private m_parserVar4 As New muWrapper.ParserVariable()
	Private m_parserVar5 As New muWrapper.ParserVariable()
	Private m_parserVar6 As New muWrapper.ParserVariable()

	''' <summary>
	''' Rounds toward positive infinity, so 1.2 gives 2 and -1.5 gives -1.
	''' </summary>
	Public Function ceiling1(ByVal val1 As Double) As Double
		Return Math.Ceiling(val1)
	End Function

	Public Function round1(ByVal val1 As Double) As Double
		' Midpoints round to the even neighbour: 2.5 gives 2, 3.5 gives 4.
		Return Math.Round(val1, 0)
	End Function

	''' <summary>
	''' Rounds toward negative infinity, so 1.8 gives 1 and -1.5 gives -2.
	''' </summary>
	Public Function floor1(ByVal val1 As Double) As Double
		Return Math.Floor(val1)
	End Function

	''' <summary>
	''' NaN never equals 0, so NaN gives 0.
	''' </summary>
	Public Function LogicalNot(ByVal val1 As Double) As Double
		' Exact comparison: only 0 gives 1; 1E-300 gives 0.
		If val1 = 0 Then
			Return 1
		Else
			Return 0
		End If
	End Function

	Public Function Square(ByVal val1 As Double) As Double
		Return val1 ^ 2
	End Function

	Public Function SquareRoot(ByVal val1 As Double) As Double
		' 9 gives 3; a negative input gives NaN.
		Return val1 ^ 0.5
	End Function

	Public Function ToRadians(ByVal val1 As Double) As Double
		' Atan(1) is pi/4, so multiplying by 4 gives pi.
		Dim pi As Double = 4 * Math.Atan(1)
		' 180 gives about 3.14159.
		Return val1 * (pi / 180)
	End Function
End Module
End Namespace
