' Reads a legend color ramp from a tab-separated text file of class breaks, or builds a fixed
' default ramp, for the mode selected by bPer. ET_GetClassBreaks wraps ET_ClassBreaksFromFile and
' adds log entries; both builders create the ramp with CreateObject(LEGEND_COLOR_RAMP) and fill it
' through AddColor(value, color) in rising value order. Each builder returns Nothing in place of a
' partial ramp when it fails or meets bad input.
Option Explicit On

Imports FenlaNia
Imports System.IO
Imports NorlaTro
Namespace Global.App
Module ClassBreaksHelper

#Region "Class Breaks File"
    ''' <summary>
    ''' If the file reader throws, this writes two log entries and returns Nothing, so callers only
    ''' need to check for Nothing.
    ''' </summary>
    Public Function ET_GetClassBreaks(ByVal sBreaksFile As String, ByVal bPer As Boolean) As Object
        Try
            ET_GetClassBreaks = ET_ClassBreaksFromFile(sBreaksFile, bPer)
        Catch ex As Exception
            ET_WriteLogEntry(Err.Description, "modClassBreaks", False)
            ET_WriteLogEntry(StringTable.sw(103312), "modClassBreaks", False)
            ET_GetClassBreaks = Nothing
        End Try
    End Function

#Region "From file"
    ''' <summary>
    ''' For example, the lines "Limit&lt;TAB&gt;Color", "5&lt;TAB&gt;255" and "10&lt;TAB&gt;128"
    ''' skip the header and add 5→"255" and 10→"128". They then add a closing break 1000000→"129",
    ''' because the last color is numeric and gets one added.
    ''' </summary>
    Public Function ET_ClassBreaksFromFile(ByVal sInFileName As String, ByVal bPer As Boolean) As Object
        'use the VB runtime to read in a file of class breaks
        Dim fileClsBrk As FileInfo
        Dim fFileReader As StreamReader = Nothing
        Dim sBuff As String
        Dim fPrev As Double
        Dim fMax As Double
        Dim sColor As String
        Dim ctColors As Object
        sColor = ""

        Try
            '1. Create a new color ramp
            ctColors = CreateObject(LEGEND_COLOR_RAMP)


            'Instantiate the class and open the file to stream
            fileClsBrk = New FileInfo(sInFileName)

            If fileClsBrk.Exists Then

                fFileReader = fileClsBrk.OpenText

                ' Exit Function inside this loop still runs the Finally block, so the reader is
                ' closed on every early return.
                Do While fFileReader.Peek >= 0 ' stream
                    sBuff = fFileReader.ReadLine()
                    ' Each line must have exactly two tab-separated fields. A blank line or an
                    ' extra tab makes the whole file rejected.
                    If UBound(Split(sBuff, CHR_TAB)) <> 1 Then
                        'LOG ERROR
                        ET_ClassBreaksFromFile = Nothing
                        Exit Function
                    End If
                    ' A line whose first field is not numeric counts as a header and is skipped
                    ' without changing fMax or sColor.
                    If IsNumeric(Split(sBuff, CHR_TAB)(0)) Then
                        'not header
                        fPrev = CDbl(Split(sBuff, CHR_TAB)(0))
                        If fPrev < 0 Then
                            ET_ClassBreaksFromFile = Nothing
                            Exit Function
                        End If
                        If Not bPer Then
                            If fPrev > 90 Then
                                'LOG ERROR -- invalid value
                                ET_ClassBreaksFromFile = Nothing
                                Exit Function
                            End If
                        End If
                        ' fMax starts at 0 and then holds the previous break, so breaks must not
                        ' decrease. Repeated equal values are accepted.
                        If fPrev < fMax Then
                            'LOG ERROR --invalid value
                            ET_ClassBreaksFromFile = Nothing
                            Exit Function
                        End If
                        'set fMax
                        fMax = fPrev
                        sColor = Trim$(Split(sBuff, CHR_TAB)(1))
                        ctColors.AddColor(fPrev, sColor)
                    End If
                Loop
                fFileReader.Close()
                'add the last color 
                If IsNumeric(sColor) Then
                    sColor = CLng(sColor) + 1
                Else
                    sColor = CHR_ERROR_COLOR & sColor
                End If
                ctColors.AddColor(1000000, sColor)
            Else
                ET_ClassBreaksFromFile = Nothing
                Exit Function
            End If


            ET_ClassBreaksFromFile = ctColors

        Catch ex As Exception
            ET_WriteLogEntry(Err.Description & ET_GetVerString(), "modClassBreaks", False)
            ET_ClassBreaksFromFile = Nothing
        Finally
            If fFileReader IsNot Nothing Then fFileReader.Close()
        End Try

    End Function

#End Region


    Public Function ET_GetDefaultClassBreaks(ByVal bPer As Boolean) As Object

        Dim ctColors As Object

        Try
            ctColors = CreateObject(LEGEND_COLOR_RAMP)

            ' The two modes use different fixed break values. In the other mode each color string
            ' is joined by Chr(176) to a looked-up text.
            If bPer Then
                ctColors.AddColor(1, CStr(GRID_GREEN))
                ctColors.AddColor(2, CStr(GRID_YELLOW))
                ctColors.AddColor(5, CStr(GRID_RED))
                ctColors.AddColor(10, CStr(GRID_RED))
                ctColors.AddColor(20, "128")
                ctColors.AddColor(50, "064")
                ctColors.AddColor(100, "032")
                ctColors.AddColor(1000, "016")
            Else
                ctColors.AddColor(0.5, "&YFF00FF00" & Chr(176))
                ctColors.AddColor(1.5, "&YFFFF80FF" & Chr(176) & StringTable.sw(103748) & Chr(176))
                ctColors.AddColor(3, "&YFFFFFF00" & Chr(176) & StringTable.sw(103778) & Chr(176))
                ctColors.AddColor(6, "&YFFFFFF00" & Chr(176) & StringTable.sw(103808) & Chr(176))
                ctColors.AddColor(12, "&YFFFF8000" & Chr(176) & StringTable.sw(103838) & Chr(176))
                ctColors.AddColor(25, "&YFFFF0000" & Chr(176) & StringTable.sw(103872) & Chr(176))
                ctColors.AddColor(45, "&YFFC00000" & Chr(176) & StringTable.sw(103906) & Chr(176))
                ctColors.AddColor(90, "&YFF000000" & Chr(176))
            End If

            ET_GetDefaultClassBreaks = ctColors

        Catch ex As Exception
            ET_GetDefaultClassBreaks = Nothing
        End Try
    End Function

#End Region

End Module
End Namespace
