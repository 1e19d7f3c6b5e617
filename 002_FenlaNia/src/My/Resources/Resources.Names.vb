' FenlaNia's named resource strings that the files read and no file held, written from their
' callers: data type names equal the names the ArcObjects stand-in gives, tool names equal the
' factory's names, labels and messages are plain English. These are plain named strings (the
' hidden texts stay in StringTable).
Namespace My.Resources
    Friend Module CustomResources
        ''' <summary>msg, read in frmETG_CostDistanceWSource.Designer.vb:81</summary>
        Friend ReadOnly Property Wizard_HelpAlgemeen() As String
            Get
                Return "Wizard help algemeen"
            End Get
        End Property
    End Module
    Friend Module Strings
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:322</summary>
        Friend ReadOnly Property ET_ErrorOccured() As String
            Get
                Return " error occured "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:296</summary>
        Friend ReadOnly Property ET_ErrorOutputAlreadyExisted() As String
            Get
                Return " error output already existed"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:314</summary>
        Friend ReadOnly Property ET_GeneralSucceeded() As String
            Get
                Return "General succeeded"
            End Get
        End Property
        ''' <summary>meta, read in ETS_GPAspectFromPolygonZTIN.vb:58</summary>
        Friend ReadOnly Property ET_GPAspectFromPolyZTIN_XML() As String
            Get
                Return "AspectFromPolygonZTIN.xml"
            End Get
        End Property
        ''' <summary>meta, read in ETS_GPAspectFromESRITIN.vb:59</summary>
        Friend ReadOnly Property ET_GPDistributionEsriTIN_XML() As String
            Get
                Return "AspectFromEsriTIN.xml"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:313</summary>
        Friend ReadOnly Property ET_LogEnd() As String
            Get
                Return "Log end"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:314</summary>
        Friend ReadOnly Property ET_LogFinished() As String
            Get
                Return "Log finished"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:306</summary>
        Friend ReadOnly Property ET_LogStartExecScriptMsg() As String
            Get
                Return "Log start exec script msg"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:317</summary>
        Friend ReadOnly Property ET_LogSucceeded() As String
            Get
                Return "Log succeeded"
            End Get
        End Property
        ''' <summary>help, read in ETS_GPAspectFromPolygonZTIN.vb:52</summary>
        Friend ReadOnly Property ET_Tooltips() As String
            Get
                Return "\Help\AspectFromPolygonZTIN.htm"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:293</summary>
        Friend ReadOnly Property ET_WarningOutputAlreadyExisted() As String
            Get
                Return " warning output already existed"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPAspectFromPolygonZTIN.vb:218</summary>
        Friend ReadOnly Property FNASPECT() As String
            Get
                Return "ASPECT"
            End Get
        End Property
        ''' <summary>toolname, read in ETS_GPAspectFromESRITIN.vb:65</summary>
        Friend ReadOnly Property GPASFESN() As String
            Get
                Return "AspectFromEsriTIN"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromESRITIN.vb:311</summary>
        Friend ReadOnly Property GPAsFrErrExecFailed() As String
            Get
                Return "Gpas fr err exec failed: "
            End Get
        End Property
        ''' <summary>label, read in ETS_GPAspectFromESRITIN.vb:35</summary>
        Friend ReadOnly Property GPAsFrES() As String
            Get
                Return "Gpas fr es"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromESRITIN.vb:321</summary>
        Friend ReadOnly Property GPasFrExErrorTIN() As String
            Get
                Return " gpas fr ex error tin "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromESRITIN.vb:281</summary>
        Friend ReadOnly Property GPasFrPnv() As String
            Get
                Return " gpas fr pnv"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPAspectFromPolygonZTIN.vb:127</summary>
        Friend ReadOnly Property GPAsFrPoint() As String
            Get
                Return "Gpas fr point"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPAspectFromPolygonZTIN.vb:129</summary>
        Friend ReadOnly Property GPAsFrPointN() As String
            Get
                Return "gpas_fr_point"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPAspectFromPolygonZTIN.vb:34</summary>
        Friend ReadOnly Property GPAsFrPolyZDN() As String
            Get
                Return "Gpas fr poly zdn"
            End Get
        End Property
        ''' <summary>toolname, read in ETS_GPAspectFromPolygonZTIN.vb:64</summary>
        Friend ReadOnly Property GPAsFrPolyZN() As String
            Get
                Return "AspectFromPolygonZTIN"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromPolygonZTIN.vb:194</summary>
        Friend ReadOnly Property GPAsFrPolyZnoZ() As String
            Get
                Return " gpas fr poly zno z"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromESRITIN.vb:189</summary>
        Friend ReadOnly Property GPAsFrSPnv() As String
            Get
                Return " gpas fr spnv"
            End Get
        End Property
        ''' <summary>dtype, read in ETS_GPAspectFromESRITIN.vb:187</summary>
        Friend ReadOnly Property gpDETinType() As String
            Get
                Return "DETin"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPAspectFromPolygonZTIN.vb:116</summary>
        Friend ReadOnly Property GPfnPlg() As String
            Get
                Return "Gpfn plg"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPAspectFromPolygonZTIN.vb:117</summary>
        Friend ReadOnly Property GPfnPlgn() As String
            Get
                Return "gpfn_plgn"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPAspectFromESRITIN.vb:238</summary>
        Friend ReadOnly Property GPFnVldError() As String
            Get
                Return "Gpfn vld error: "
            End Get
        End Property
        ''' <summary>dtype, read in ETS_GPAspectFromESRITIN.vb:186</summary>
        Friend ReadOnly Property gpGPTinLayerType() As String
            Get
                Return "GPTinLayer"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPAspectFromESRITIN.vb:111</summary>
        Friend ReadOnly Property GPvlrESTIN() As String
            Get
                Return "Gpvlr estin"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPAspectFromESRITIN.vb:113</summary>
        Friend ReadOnly Property GPvlrESTINN() As String
            Get
                Return "gpvlr_estinn"
            End Get
        End Property
    End Module
    Partial Friend Module Resources
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:383</summary>
        Friend ReadOnly Property BadInputData1() As String
            Get
                Return " bad input data1"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPVolumeOfPolygonZTIN.vb:123</summary>
        Friend ReadOnly Property C_Par_001_ZValue() As String
            Get
                Return "C par zvalue"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPVolumeOfPolygonZTIN.vb:100</summary>
        Friend ReadOnly Property C_Par_003_InputBoundaryClass() As String
            Get
                Return "C par input boundary class"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPVolumeOfPolygonZTIN.vb:112</summary>
        Friend ReadOnly Property C_Par_038_OutputTextFile() As String
            Get
                Return "C par output text file"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:355</summary>
        Friend ReadOnly Property CVT_CLASS_FEATURESET_Z() As String
            Get
                Return " cvt class featureset z"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:355</summary>
        Friend ReadOnly Property CVT_EsriTIN_TO_ESRIFEATURES() As String
            Get
                Return "Cvt esri tin to esrifeatures: "
            End Get
        End Property
        ''' <summary>label, read in ETS_GPEsriTINToPolygonZ.vb:147</summary>
        Friend ReadOnly Property EnumRasTextAngHorizontal() As String
            Get
                Return "Enum ras text ang horizontal"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPEsriTINToPolygonZ.vb:129</summary>
        Friend ReadOnly Property EnumRasTextAzimuth() As String
            Get
                Return "Enum ras text azimuth"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:25</summary>
        Friend ReadOnly Property ETGeoWizardsCaption() As String
            Get
                Return "Wizards"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:463</summary>
        Friend ReadOnly Property ETPatchTin23DByDZLine_ErrorString() As String
            Get
                Return " etpatch tin23dby dzline error string "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:450</summary>
        Friend ReadOnly Property ETPatchTin2No3d_ErrorString() As String
            Get
                Return "Etpatch tin2no3d error string: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:456</summary>
        Friend ReadOnly Property ExitingCoreFunc() As String
            Get
                Return "Exiting core func"
            End Get
        End Property
        ''' <summary>dtype, read in ETS_GPEsriTINToPolygonZ.vb:219</summary>
        Friend ReadOnly Property GPT_ESRITinDataSetType() As String
            Get
                Return "DETin"
            End Get
        End Property
        ''' <summary>dtype, read in ETS_GPEsriTINToPolygonZ.vb:219</summary>
        Friend ReadOnly Property GPT_ESRITinLayerType() As String
            Get
                Return "GPTinLayer"
            End Get
        End Property
        ''' <summary>help, read in ETS_GPEsriTINToPolygonZ.vb:49</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZHelpFileName() As String
            Get
                Return "\Help\EsriTINToPolygonZ.htm"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPEsriTINToPolygonZ.vb:107</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZIn() As String
            Get
                Return "Gpt esritin to polygon zin"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPEsriTINToPolygonZ.vb:29</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZLongName() As String
            Get
                Return "Gpt esritin to polygon zlong name"
            End Get
        End Property
        ''' <summary>meta, read in ETS_GPEsriTINToPolygonZ.vb:55</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZMetaFile() As String
            Get
                Return "EsriTINToPolygonZ.xml"
            End Get
        End Property
        ''' <summary>toolname, read in ETS_GPEsriTINToPolygonZ.vb:61</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZName() As String
            Get
                Return "EsriTINToPolygonZ"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPEsriTINToPolygonZ.vb:118</summary>
        Friend ReadOnly Property GPT_ESRITinToPolygonZOutFC() As String
            Get
                Return "Gpt esritin to polygon zout fc"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:444</summary>
        Friend ReadOnly Property LogDefaultFolder() As String
            Get
                Return "Log default folder"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:452</summary>
        Friend ReadOnly Property LogEndSection() As String
            Get
                Return "----------------------------------------"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:451</summary>
        Friend ReadOnly Property MessageNotOK() As String
            Get
                Return "Message not ok"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:452</summary>
        Friend ReadOnly Property MessageOK() As String
            Get
                Return "Message ok"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:396</summary>
        Friend ReadOnly Property msgDelOutFile() As String
            Get
                Return " msg del out file"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:399</summary>
        Friend ReadOnly Property msgFileExists() As String
            Get
                Return " msg file exists"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:223</summary>
        Friend ReadOnly Property msgInvalidData() As String
            Get
                Return " msg invalid data"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:288</summary>
        Friend ReadOnly Property pNORMAL_X() As String
            Get
                Return "NORMAL_X"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:297</summary>
        Friend ReadOnly Property pNORMAL_Y() As String
            Get
                Return "NORMAL_Y"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:306</summary>
        Friend ReadOnly Property pNORMAL_Z() As String
            Get
                Return "NORMAL_Z"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:245</summary>
        Friend ReadOnly Property pObjectGrID() As String
            Get
                Return "OBJ_GRID"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:316</summary>
        Friend ReadOnly Property pPolyAngle() As String
            Get
                Return "POLYANGLE"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:253</summary>
        Friend ReadOnly Property pPolyArea() As String
            Get
                Return "POLYAREA"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:261</summary>
        Friend ReadOnly Property pVRTEX_X() As String
            Get
                Return "VERTEX_X"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:270</summary>
        Friend ReadOnly Property pVRTEX_Y() As String
            Get
                Return "VERTEX_Y"
            End Get
        End Property
        ''' <summary>field, read in ETS_GPEsriTINToPolygonZ.vb:279</summary>
        Friend ReadOnly Property pVRTEX_Z() As String
            Get
                Return "VERTEX_Z"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:335</summary>
        Friend ReadOnly Property S_08_HLine() As String
            Get
                Return "----------------------------------------"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:334</summary>
        Friend ReadOnly Property S_09_PFS_Fail() As String
            Get
                Return "S pfs fail: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:330</summary>
        Friend ReadOnly Property S_13_HLine() As String
            Get
                Return "----------------------------------------"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:329</summary>
        Friend ReadOnly Property S_14_PFS_OK() As String
            Get
                Return "S pfs ok"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:330</summary>
        Friend ReadOnly Property S_15_Blank() As String
            Get
                Return ""
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:342</summary>
        Friend ReadOnly Property S_16_CatchError() As String
            Get
                Return " s catch error "
            End Get
        End Property
        ''' <summary>marker, read in ETS_GPVolumeOfPolygonZTIN.vb:186</summary>
        Friend ReadOnly Property S_DatasetPathMarker() As String
            Get
                Return "\"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:273</summary>
        Friend ReadOnly Property str00008() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>label, read in frmETG_Density.vb:46</summary>
        Friend ReadOnly Property str00044() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:263</summary>
        Friend ReadOnly Property str00285() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:276</summary>
        Friend ReadOnly Property str00290() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:263</summary>
        Friend ReadOnly Property str10000() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:272</summary>
        Friend ReadOnly Property str10195() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:211</summary>
        Friend ReadOnly Property str10197() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>label, read in frmETG_Density.vb:195</summary>
        Friend ReadOnly Property str10198() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:198</summary>
        Friend ReadOnly Property str10199() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>label, read in frmETG_Density.vb:204</summary>
        Friend ReadOnly Property str10200() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:102</summary>
        Friend ReadOnly Property str10201() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:102</summary>
        Friend ReadOnly Property str10202() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:86</summary>
        Friend ReadOnly Property str10203() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:150</summary>
        Friend ReadOnly Property str10204() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:403</summary>
        Friend ReadOnly Property str10205() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:405</summary>
        Friend ReadOnly Property str10206() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>label, read in frmBuildTinWizard.Designer.vb:65</summary>
        Friend ReadOnly Property str123679() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmBuildTinWizard.Designer.vb:44</summary>
        Friend ReadOnly Property str5645() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_Density.vb:199</summary>
        Friend ReadOnly Property str9998() As String
            Get
                Return "Value"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:418</summary>
        Friend ReadOnly Property strAlreadyExistsOverwriteOption() As String
            Get
                Return " already exists overwrite option"
            End Get
        End Property
        ''' <summary>marker, read in ETS_GPCleanPolylineZSpikes.vb:254</summary>
        Friend ReadOnly Property strCatalogPath() As String
            Get
                Return "CATALOGPATH:"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:279</summary>
        Friend ReadOnly Property strChooseOutputRasterTitle() As String
            Get
                Return "Choose output raster title"
            End Get
        End Property
        ''' <summary>code, read in ETS_GPCleanPolylineZSpikes.vb:148</summary>
        Friend ReadOnly Property strDescriptive() As String
            Get
                Return "Descriptive"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:469</summary>
        Friend ReadOnly Property strErrDuringExecution() As String
            Get
                Return "Err during execution: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:464</summary>
        Friend ReadOnly Property strET_Begin_execution_of() As String
            Get
                Return "Et begin execution of"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:470</summary>
        Friend ReadOnly Property strET_Ended_execution_of() As String
            Get
                Return "Et ended execution of"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:475</summary>
        Friend ReadOnly Property strET_Finished_execution_of() As String
            Get
                Return "Et finished execution of"
            End Get
        End Property
        ''' <summary>label, read in frmETG_FeaturesToRaster.vb:77</summary>
        Friend ReadOnly Property strETGeoWizardHelp_FeaturesToRaster() As String
            Get
                Return "Features to raster"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:274</summary>
        Friend ReadOnly Property strETGeoWizardsCaption() As String
            Get
                Return "Wizards"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPCleanPolylineZSpikes.vb:141</summary>
        Friend ReadOnly Property strFCZSpikeCriterion() As String
            Get
                Return "Fczspike criterion"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPCleanPolylineZSpikes.vb:160</summary>
        Friend ReadOnly Property strFCZSpikeCriterionDepth() As String
            Get
                Return "Fczspike criterion depth"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPCleanPolylineZSpikes.vb:162</summary>
        Friend ReadOnly Property strFCZSpikeCriterionDepthID() As String
            Get
                Return "str_fczspike_criterion_depth"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPCleanPolylineZSpikes.vb:171</summary>
        Friend ReadOnly Property strFCZSpikeCriterionDistance() As String
            Get
                Return "Fczspike criterion distance"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPCleanPolylineZSpikes.vb:173</summary>
        Friend ReadOnly Property strFCZSpikeCriterionDistanceID() As String
            Get
                Return "str_fczspike_criterion_distance"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPCleanPolylineZSpikes.vb:143</summary>
        Friend ReadOnly Property strFCZSpikeCriterionID() As String
            Get
                Return "str_fczspike_criterion"
            End Get
        End Property
        ''' <summary>label, read in frmETG_FeaturesToRaster.vb:51</summary>
        Friend ReadOnly Property strFileGDBRaster() As String
            Get
                Return "File gdbraster"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:161</summary>
        Friend ReadOnly Property strFileTravererLogStart() As String
            Get
                Return "File traverer log start"
            End Get
        End Property
        ''' <summary>label, read in frmETG_FeaturesToRaster.vb:200</summary>
        Friend ReadOnly Property strFileTravererStatusComplete() As String
            Get
                Return "File traverer status complete"
            End Get
        End Property
        ''' <summary>label, read in frmETG_FeaturesToRaster.vb:207</summary>
        Friend ReadOnly Property strFileTravererStatusFailed() As String
            Get
                Return "File traverer status failed"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:53</summary>
        Friend ReadOnly Property strGRIDRaster() As String
            Get
                Return "Gridraster"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:317</summary>
        Friend ReadOnly Property strHasnocheckbox() As String
            Get
                Return " hasnocheckbox"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:266</summary>
        Friend ReadOnly Property strHasNoZ() As String
            Get
                Return " has no z"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPCleanPolylineZSpikes.vb:118</summary>
        Friend ReadOnly Property strInputClipLine() As String
            Get
                Return "Input clip line"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPCleanPolylineZSpikes.vb:119</summary>
        Friend ReadOnly Property strInputClipLineID() As String
            Get
                Return "str_input_clip_line"
            End Get
        End Property
        ''' <summary>label, read in frmETG_FeaturesToRaster.vb:73</summary>
        Friend ReadOnly Property strM2RasterMenuCaption() As String
            Get
                Return "M2raster menu"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:274</summary>
        Friend ReadOnly Property strMsgBoxChooseTemplateFeature() As String
            Get
                Return "Msg box choose template feature"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:97</summary>
        Friend ReadOnly Property strMsgBoxCloseWindow() As String
            Get
                Return "Msg box close window"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:97</summary>
        Friend ReadOnly Property strMsgBoxCloseWindowTitle() As String
            Get
                Return "Msg box close window title"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:29</summary>
        Friend ReadOnly Property strMsgBoxErrorReadingLayers() As String
            Get
                Return "Msg box error reading layers"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:63</summary>
        Friend ReadOnly Property strMsgBoxMoreRasters() As String
            Get
                Return "Msg box more rasters"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:34</summary>
        Friend ReadOnly Property strMsgBoxNoDataFrames() As String
            Get
                Return "Msg box no data frames"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:34</summary>
        Friend ReadOnly Property strMsgBoxNoDataFramesTitle() As String
            Get
                Return "Msg box no data frames title"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:345</summary>
        Friend ReadOnly Property strMustBeGreaterOrEqual0() As String
            Get
                Return " must be greater or equal0"
            End Get
        End Property
        ''' <summary>case, read in ETS_GPCleanPolylineZSpikes.vb:308</summary>
        Friend ReadOnly Property strObjclass() As String
            Get
                Return "ObjClass"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPCleanPolylineZSpikes.vb:129</summary>
        Friend ReadOnly Property strOutputFeatureClass() As String
            Get
                Return "Output feature class"
            End Get
        End Property
        ''' <summary>param, read in ETS_GPCleanPolylineZSpikes.vb:131</summary>
        Friend ReadOnly Property strOutputFeatureClassID() As String
            Get
                Return "str_output_feature_class"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:471</summary>
        Friend ReadOnly Property strParameter() As String
            Get
                Return "Parameter"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:392</summary>
        Friend ReadOnly Property strPoint() As String
            Get
                Return "Point"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:203</summary>
        Friend ReadOnly Property strRasterName() As String
            Get
                Return "Raster name"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:212</summary>
        Friend ReadOnly Property strResult() As String
            Get
                Return "Result"
            End Get
        End Property
        ''' <summary>case, read in ETS_GPCleanPolylineZSpikes.vb:311</summary>
        Friend ReadOnly Property strSeparator() As String
            Get
                Return "Separator"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:146</summary>
        Friend ReadOnly Property strStatIsValid() As String
            Get
                ' the success text of RasterFileUtils.ETG_IsValidRasterName, which callers compare with it
                Return Global.FenlaNia.LocalData.STE_RasterOK
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:204</summary>
        Friend ReadOnly Property strTextSpace() As String
            Get
                Return "Text space"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:52</summary>
        Friend ReadOnly Property strTIFFRaster() As String
            Get
                Return "Tiffraster"
            End Get
        End Property
        ''' <summary>code, read in ETS_GPCleanPolylineZSpikes.vb:149</summary>
        Friend ReadOnly Property strTolerance() As String
            Get
                Return "Tolerance"
            End Get
        End Property
        ''' <summary>msg, read in frmETG_FeaturesToRaster.vb:393</summary>
        Friend ReadOnly Property strUseFeatureZ() As String
            Get
                Return "Use feature z"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPCleanPolylineZSpikes.vb:415</summary>
        Friend ReadOnly Property strWillBeDeleted() As String
            Get
                Return " will be deleted"
            End Get
        End Property
        ''' <summary>msg, read in frmETS_SaveGraphicsAsLayer.vb:34</summary>
        Friend ReadOnly Property Surf_SaveStormAreaAs() As String
            Get
                Return "Surf save storm area as"
            End Get
        End Property
        ''' <summary>help, read in ETS_GPVolumeOfPolygonZTIN.vb:43</summary>
        Friend ReadOnly Property T_G_ET_Surface_chm() As String
            Get
                Return "\Help\VolumeOfPolygonZTIN.htm"
            End Get
        End Property
        ''' <summary>toolname, read in ETS_GPVolumeOfPolygonZTIN.vb:55</summary>
        Friend ReadOnly Property T_GPVolumeOfPolygonZTIN() As String
            Get
                Return "VolumeOfPolygonZTIN"
            End Get
        End Property
        ''' <summary>label, read in ETS_GPVolumeOfPolygonZTIN.vb:25</summary>
        Friend ReadOnly Property T_V_EC_057_VolumeOfPolygonFromTIN() As String
            Get
                Return "T v ec volume of polygon from tin"
            End Get
        End Property
        ''' <summary>meta, read in ETS_GPVolumeOfPolygonZTIN.vb:49</summary>
        Friend ReadOnly Property T_V_EC_057_VolumeOfPolygonFromTIN_xml() As String
            Get
                Return "VolumeOfPolygonZTIN.xml"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:215</summary>
        Friend ReadOnly Property V_001_ValidateError() As String
            Get
                Return "V validate error: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:205</summary>
        Friend ReadOnly Property V_004_FileAlreadyExists() As String
            Get
                Return " v file already exists"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:194</summary>
        Friend ReadOnly Property V_007_CoordinatesWithoutZ() As String
            Get
                Return " v coordinates without z"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:343</summary>
        Friend ReadOnly Property ValidateErrorString() As String
            Get
                Return "Validate error string: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPEsriTINToPolygonZ.vb:343</summary>
        Friend ReadOnly Property ValidateErrorString2() As String
            Get
                Return " validate error string2"
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:304</summary>
        Friend ReadOnly Property Z_EC_TXT_001_ZvalueForCalculations() As String
            Get
                Return "Z ec txt zvalue for calculations: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:305</summary>
        Friend ReadOnly Property Z_EC_TXT_002_VolumeAboveTIN() As String
            Get
                Return "Z ec txt volume above tin: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:306</summary>
        Friend ReadOnly Property Z_EC_TXT_003_AreaAboveTIN() As String
            Get
                Return "Z ec txt area above tin: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:307</summary>
        Friend ReadOnly Property Z_EC_TXT_004_VolumeBelowTIN() As String
            Get
                Return "Z ec txt volume below tin: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:308</summary>
        Friend ReadOnly Property Z_EC_TXT_005_AreaBelowTIN() As String
            Get
                Return "Z ec txt area below tin: "
            End Get
        End Property
        ''' <summary>msg, read in ETS_GPVolumeOfPolygonZTIN.vb:309</summary>
        Friend ReadOnly Property Z_EC_TXT_006_Space_String() As String
            Get
                Return " "
            End Get
        End Property
    End Module
End Namespace
