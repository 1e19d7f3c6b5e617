Namespace My.Resources
    ' The five pixel type names are the values the change-type dialog offers and the
    ' tools pass (frmETG_ChangeRasterType's list: byte, 16-bit, 32-bit integer, float, double); the
    ' temporary raster format is the one RasterFileUtils.ETG_GetTempRasterName knows.
    Partial Friend Module Resources
        ''' <summary>
        ''' Unlike the fixed texts further down, this text is not held here: every read calls
        ''' App.StringTable.GetString again with this property's own id, and this module keeps no
        ''' copy of the result.
        ''' </summary>
        Friend ReadOnly Property Byte_Unsigned() As String
            Get
                Return Global.App.StringTable.GetString(35717)
            End Get
        End Property
        Friend ReadOnly Property Signed_Integer() As String
            Get
                Return Global.App.StringTable.GetString(35726)
            End Get
        End Property
        ''' <summary>
        ''' Floating_Point, Floating_Point_Decimal and Floating_Point_Double each read a different
        ''' string-table id, so changing one table entry leaves the other two names as they were.
        ''' </summary>
        Friend ReadOnly Property Floating_Point() As String
            Get
                Return Global.App.StringTable.GetString(30923)
            End Get
        End Property
        Friend ReadOnly Property Floating_Point_Decimal() As String
            Get
                Return Global.App.StringTable.GetString(35737)
            End Get
        End Property
        Friend ReadOnly Property Floating_Point_Double() As String
            Get
                Return Global.App.StringTable.GetString(35750)
            End Get
        End Property
        ''' <summary>
        ''' Text_Type is also read from the string table on each access, like the pixel type names
        ''' above.
        ''' </summary>
        Friend ReadOnly Property Text_Type() As String
            Get
                Return Global.App.StringTable.GetString(30896)
            End Get
        End Property
        ''' <summary>
        ''' From here to the end, every property returns literal English text, which stays the same
        ''' whatever the string table holds.
        ''' </summary>
        Friend ReadOnly Property Cannot_change_type() As String
            Get
                Return "Cannot change the data type"
            End Get
        End Property
        ''' <summary>
        ''' ET_ChangeBlock, ET_ChangeBlockEnd, ET_of and ET_finaliseRaster1 carry their own spaces
        ''' and full stop, so a caller that puts numbers between them adds no spaces of its own. For
        ''' example, " of " between 2 and 5 reads "2 of 5", and " - block " before 3 followed by "."
        ''' reads " - block 3.".
        ''' </summary>
        Friend ReadOnly Property ET_ChangeBlock() As String
            Get
                Return " - block "
            End Get
        End Property
        Friend ReadOnly Property ET_ChangeBlockEnd() As String
            Get
                Return "."
            End Get
        End Property
        Friend ReadOnly Property ET_of() As String
            Get
                Return " of "
            End Get
        End Property
        Friend ReadOnly Property ET_finaliseRaster1() As String
            Get
                Return "Changing band "
            End Get
        End Property
        ''' <summary>
        ''' The direction names are plain words with no further formatting, and ET_Flat is the one
        ''' that names no direction.
        ''' </summary>
        Friend ReadOnly Property ET_East() As String
            Get
                Return "East"
            End Get
        End Property
        Friend ReadOnly Property ET_Flat() As String
            Get
                Return "Flat"
            End Get
        End Property
        ''' <summary>
        ''' Several properties return the same word: ET_NorthEast and ET_NorthNorthwest both give
        ''' "North", ET_Southwest and ET_Westsouthwest both give "Southwest", and ET_WestNorthwest
        ''' gives "Northwest". A shown string therefore does not tell which property produced it.
        ''' </summary>
        Friend ReadOnly Property ET_NorthEast() As String
            Get
                Return "North"
            End Get
        End Property
        Friend ReadOnly Property ET_NorthNorthwest() As String
            Get
                Return "North"
            End Get
        End Property
        Friend ReadOnly Property ET_South() As String
            Get
                Return "South"
            End Get
        End Property
        Friend ReadOnly Property ET_SouthEast() As String
            Get
                Return "Southeast"
            End Get
        End Property
        Friend ReadOnly Property ET_Southwest() As String
            Get
                Return "Southwest"
            End Get
        End Property
        Friend ReadOnly Property ET_West() As String
            Get
                Return "West"
            End Get
        End Property
        Friend ReadOnly Property ET_WestNorthwest() As String
            Get
                Return "Northwest"
            End Get
        End Property
        Friend ReadOnly Property ET_Westsouthwest() As String
            Get
                Return "Southwest"
            End Get
        End Property
        ''' <summary>
        ''' The error texts are whole sentences with no leading or trailing space, and none of them
        ''' has a slot for a value.
        ''' </summary>
        Friend ReadOnly Property ET_ErrorCheckingDataType() As String
            Get
                Return "Error checking the data type"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorCheckingNeedToChangeType() As String
            Get
                Return "Error checking the need to change the type"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGetingGridParamsFromEnv() As String
            Get
                Return "Error getting grid parameters from the envelope"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGettingCellsizeRaster() As String
            Get
                Return "Error getting the raster cell size"
            End Get
        End Property
        Friend ReadOnly Property ET_ErrorGettingRasterStats() As String
            Get
                Return "Error getting raster statistics"
            End Get
        End Property
        Friend ReadOnly Property ET_GridParametersNotFound() As String
            Get
                Return "Grid parameters not found"
            End Get
        End Property
        Friend ReadOnly Property ET_OutputTypeNotSupported() As String
            Get
                Return "Output type not supported"
            End Get
        End Property
        Friend ReadOnly Property ET_PixelTypeNotSupported() As String
            Get
                Return "Pixel type not supported"
            End Get
        End Property
        Friend ReadOnly Property ET_RasterNotSquaredCellsize() As String
            Get
                Return "The raster cells are not square"
            End Get
        End Property
        ''' <summary>
        ''' ET_RasterNotSquaredCellsize1 returns "Grid parameters", not a second wording of the
        ''' square-cell message above.
        ''' </summary>
        Friend ReadOnly Property ET_RasterNotSquaredCellsize1() As String
            Get
                Return "Grid parameters"
            End Get
        End Property
        Friend ReadOnly Property ET_RawPixelsNotFound() As String
            Get
                Return "Raw pixels not found"
            End Get
        End Property
        ''' <summary>
        ''' ET_SubChangeDataType is the bare routine name, while ET_errSubro already contains that
        ''' name and ends with "at step ". Appending a step number such as 3 gives "Error in
        ''' ETG_ChangeDataType at step 3".
        ''' </summary>
        Friend ReadOnly Property ET_SubChangeDataType() As String
            Get
                Return "ETG_ChangeDataType"
            End Get
        End Property
        Friend ReadOnly Property ET_errSubro() As String
            Get
                Return "Error in ETG_ChangeDataType at step "
            End Get
        End Property
        ''' <summary>
        ''' cancelled_by_user is fixed text, so it does not vary with the string table used for the
        ''' pixel type names.
        ''' </summary>
        Friend ReadOnly Property cancelled_by_user() As String
            Get
                Return "Cancelled by user"
            End Get
        End Property
    End Module
End Namespace
