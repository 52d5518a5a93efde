' Strongly typed access to the resources in My\Resources.resx, laid out like the output of the
' Visual Studio resource generator (StronglyTypedResourceBuilder). Keep it in step with the .resx:
' one property per key, String for text, System.Drawing.Bitmap for images.

Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource module, for looking up localized strings, etc.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '''<summary>
        '''  Returns the cached ResourceManager instance used by this module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("DRALAVIK.Velvavex4Plant3D.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '''<summary>
        '''  Overrides the current thread's CurrentUICulture property for all
        '''  resource lookups using this strongly typed resource module.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property All_parts_exported() As String
            Get
                Return ResourceManager.GetString("All_parts_exported", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_0_Exception_occured_in_Function_1_Details() As String
            Get
                Return ResourceManager.GetString("An_0_Exception_occured_in_Function_1_Details", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_Error_occured_during_check_of_blocking_position_value() As String
            Get
                Return ResourceManager.GetString("An_Error_occured_during_check_of_blocking_position_value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property An_Error_occured_during_check_of_E_dim_value() As String
            Get
                Return ResourceManager.GetString("An_Error_occured_during_check_of_E_dim_value", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AnX0ExceptionOccuredInFunctionX1DetailsX2X() As String
            Get
                Return ResourceManager.GetString("AnX0ExceptionOccuredInFunctionX1DetailsX2X", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AssemblyDesignedForAutoCADVersionX0XX1Plea() As String
            Get
                Return ResourceManager.GetString("AssemblyDesignedForAutoCADVersionX0XX1Plea", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property AssemblyX0Loaded() As String
            Get
                Return ResourceManager.GetString("AssemblyX0Loaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Block() As String
            Get
                Return ResourceManager.GetString("Block", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property BlockWithTheSameNameAlreadyInTheDatabaseAn() As String
            Get
                Return ResourceManager.GetString("BlockWithTheSameNameAlreadyInTheDatabaseAn", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTAccessDataLinkManagerForPipingDataNotS() As String
            Get
                Return ResourceManager.GetString("CanTAccessDataLinkManagerForPipingDataNotS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTAccessPlantManagerPlantProjectDataNotS() As String
            Get
                Return ResourceManager.GetString("CanTAccessPlantManagerPlantProjectDataNotS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTCreateDirectoryForUserSettingsFile() As String
            Get
                Return ResourceManager.GetString("CanTCreateDirectoryForUserSettingsFile", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CanTOpenTheDatabaseExitingFunction() As String
            Get
                Return ResourceManager.GetString("CanTOpenTheDatabaseExitingFunction", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property CommonConfigurationFileDoesnTExistUsingDef() As String
            Get
                Return ResourceManager.GetString("CommonConfigurationFileDoesnTExistUsingDef", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseFileX0NotFound() As String
            Get
                Return ResourceManager.GetString("DatabaseFileX0NotFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DatabaseSettingNotCorrectPleaseCheck() As String
            Get
                Return ResourceManager.GetString("DatabaseSettingNotCorrectPleaseCheck", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property directory_does_not_exist() As String
            Get
                Return ResourceManager.GetString("directory_does_not_exist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property DOTNET_assembly_XXX_loaded() As String
            Get
                Return ResourceManager.GetString("DOTNET_assembly_XXX_loaded", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Dralavik() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Dralavik", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property EmptyBlockNameFound() As String
            Get
                Return ResourceManager.GetString("EmptyBlockNameFound", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property EnterCompleteL3DFilePath() As String
            Get
                Return ResourceManager.GetString("EnterCompleteL3DFilePath", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Entered_PartNo_not_in_list() As String
            Get
                Return ResourceManager.GetString("Entered_PartNo_not_in_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Error_during_filling_the_combobox_for_part_numbers() As String
            Get
                Return ResourceManager.GetString("Error_during_filling_the_combobox_for_part_numbers", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorCheckIfSupportExistFailed() As String
            Get
                Return ResourceManager.GetString("ErrorCheckIfSupportExistFailed", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringDeletionOfSupportInVELVAVEX() As String
            Get
                Return ResourceManager.GetString("ErrorDuringDeletionOfSupportInVELVAVEX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorDuringPlugInInitialization() As String
            Get
                Return ResourceManager.GetString("ErrorDuringPlugInInitialization", resourceCulture)
            End Get
        End Property


        Friend ReadOnly Property ErrorDuringPlugInInitialization2() As String
            Get
                Return ResourceManager.GetString("ErrorDuringPlugInInitialization2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonbtl8DbDoesnTExistInVELVAVEXProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonbtl8DbDoesnTExistInVELVAVEXProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonetr8DbDoesnTExistInVELVAVEXProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonetr8DbDoesnTExistInVELVAVEXProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonstr8DbDoesnTExistInVELVAVEXProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonstr8DbDoesnTExistInVELVAVEXProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorFileKonstz8DbDoesnTExistInVELVAVEXProjec() As String
            Get
                Return ResourceManager.GetString("ErrorFileKonstz8DbDoesnTExistInVELVAVEXProjec", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVELVAVEXDrawingNumberHasWrongFormat() As String
            Get
                Return ResourceManager.GetString("ErrorVELVAVEXDrawingNumberHasWrongFormat", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVELVAVEXDrawingNumberNotSpecified() As String
            Get
                Return ResourceManager.GetString("ErrorVELVAVEXDrawingNumberNotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVELVAVEXProjectDirectoryDoesnTExist() As String
            Get
                Return ResourceManager.GetString("ErrorVELVAVEXProjectDirectoryDoesnTExist", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ErrorVELVAVEXProjectDirectoryNotSpecified() As String
            Get
                Return ResourceManager.GetString("ErrorVELVAVEXProjectDirectoryNotSpecified", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FileOpenDialog_L3D_FilterText() As String
            Get
                Return ResourceManager.GetString("FileOpenDialog_L3D_FilterText", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0NoGeometryCreatedForPartNX1() As String
            Get
                Return ResourceManager.GetString("FunctionX0NoGeometryCreatedForPartNX1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0PartX1NotFoundInDataTableX2SQLX3() As String
            Get
                Return ResourceManager.GetString("FunctionX0PartX1NotFoundInDataTableX2SQLX3", resourceCulture)
            End Get
        End Property




























        Friend ReadOnly Property FunctionX0RohrIdX1NotDefined() As String
            Get
                Return ResourceManager.GetString("FunctionX0RohrIdX1NotDefined", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property FunctionX0SelStrX1ReturnedNoRows() As String
            Get
                Return ResourceManager.GetString("FunctionX0SelStrX1ReturnedNoRows", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Group() As String
            Get
                Return ResourceManager.GetString("Group", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Input_value_greater_than_allowed_maximum() As String
            Get
                Return ResourceManager.GetString("Input_value_greater_than_allowed_maximum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Input_value_less_than_allowed_minimum() As String
            Get
                Return ResourceManager.GetString("Input_value_less_than_allowed_minimum", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoadingAborted() As String
            Get
                Return ResourceManager.GetString("LoadingAborted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property LoggingInformationWillBeWrittenToTheFileX0() As String
            Get
                Return ResourceManager.GetString("LoggingInformationWillBeWrittenToTheFileX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MoreThanOneBlockReferenceForSupportBlockX0() As String
            Get
                Return ResourceManager.GetString("MoreThanOneBlockReferenceForSupportBlockX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_Blocking_Position_Entered() As String
            Get
                Return ResourceManager.GetString("No_Blocking_Position_Entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_E_dimension_entered() As String
            Get
                Return ResourceManager.GetString("No_E_dimension_entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_geometry_elements_return_from_part_function() As String
            Get
                Return ResourceManager.GetString("No_geometry_elements_return_from_part_function", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_L_dimension_entered() As String
            Get
                Return ResourceManager.GetString("No_L_dimension_entered", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property No_PartNo_in_list() As String
            Get
                Return ResourceManager.GetString("No_PartNo_in_list", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectEventManagerIsnTAssigned() As String
            Get
                Return ResourceManager.GetString("ObjectEventManagerIsnTAssigned", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ObjectEventManagerIsStillExisting() As String
            Get
                Return ResourceManager.GetString("ObjectEventManagerIsStillExisting", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Please_select_a_directory_first() As String
            Get
                Return ResourceManager.GetString("Please_select_a_directory_first", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseCheckManually() As String
            Get
                Return ResourceManager.GetString("PleaseCheckManually", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseEnterPoint() As String
            Get
                Return ResourceManager.GetString("PleaseEnterPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property PleaseMakeAScreenShotOfThisMessageAndSendI() As String
            Get
                Return ResourceManager.GetString("PleaseMakeAScreenShotOfThisMessageAndSendI", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Select_Entry_From_List() As String
            Get
                Return ResourceManager.GetString("Select_Entry_From_List", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectFirstBuildingConnectionPointOrientat() As String
            Get
                Return ResourceManager.GetString("SelectFirstBuildingConnectionPointOrientat", resourceCulture)
            End Get
        End Property


        Friend ReadOnly Property SelectSecondBuildingConnectionPoint() As String
            Get
                Return ResourceManager.GetString("SelectSecondBuildingConnectionPoint", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTheBuildingConnectionPointOrientatio() As String
            Get
                Return ResourceManager.GetString("SelectTheBuildingConnectionPointOrientatio", resourceCulture)
            End Get
        End Property



        Friend ReadOnly Property SelectThePipeCenterPointOrientationOfClamp() As String
            Get
                Return ResourceManager.GetString("SelectThePipeCenterPointOrientationOfClamp", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SelectTrapezePoint() As String
            Get
                Return ResourceManager.GetString("SelectTrapezePoint", resourceCulture)
            End Get
        End Property



        Friend ReadOnly Property SomeBlocksWithNameX0WillNotBeDeleted() As String
            Get
                Return ResourceManager.GetString("SomeBlocksWithNameX0WillNotBeDeleted", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property SupportDeletedInVELVAVEX() As String
            Get
                Return ResourceManager.GetString("SupportDeletedInVELVAVEX", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property TheCurrentDwgFilesIsnTPartOfTheCurrentPlan() As String
            Get
                Return ResourceManager.GetString("TheCurrentDwgFilesIsnTPartOfTheCurrentPlan", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Typ11() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ11", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ11a() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ11a", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ12() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ12", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ12a() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ12a", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ161() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ161", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ162() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ162", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ20() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ20", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ20_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ20_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ21() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ21", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ22() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ22", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ25() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ25", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ26() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ26", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ27() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ27", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ27_9() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ27_9", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ28() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ28", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ30() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ30", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ33() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ33", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ35() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ35", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ36() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ36", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ37() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ37", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ39", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ40() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ40", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ41() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ41", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ42() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ42", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ42_17() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ42_17", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ43() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ43", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ44() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ44", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ44_5() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ44_5", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ45() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ45", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ46() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ46", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ48() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ48", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ49() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ49", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ51() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ51", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ52() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ52", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ53_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ53_19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ53_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ53_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_19() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_19", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_29() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_29", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ54_39() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ54_39", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ56() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ56", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ57() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ57", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ58() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ58", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ60() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ60", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ61() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ61", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ62() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ62", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ63() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ63", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ64() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ64", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ65() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ65", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ73() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ73", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ74() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ74", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ75() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ75", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ760() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ760", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property typ761() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("typ761", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ77() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ77", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ78() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ78", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ791() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ791", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ794() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ794", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ795() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ795", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ797() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ797", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Typ799() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Typ799", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Unknown_Type_0() As String
            Get
                Return ResourceManager.GetString("Unknown_Type_0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UnknownErrorX0Occured() As String
            Get
                Return ResourceManager.GetString("UnknownErrorX0Occured", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property UserConfigurationFileDoesnTExistUsingDefau() As String
            Get
                Return ResourceManager.GetString("UserConfigurationFileDoesnTExistUsingDefau", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Velvavex4AcadSelectedLayerForDRALAVIKSupportsNo() As String
            Get
                Return ResourceManager.GetString("Velvavex4AcadSelectedLayerForDRALAVIKSupportsNo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Velvavex4Plant3DTheCurrentDwgFileBelongsToThe() As String
            Get
                Return ResourceManager.GetString("Velvavex4Plant3DTheCurrentDwgFileBelongsToThe", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Velvavex4Plant3DTheCurrentDwgFileIsnTPartOfTh() As String
            Get
                Return ResourceManager.GetString("Velvavex4Plant3DTheCurrentDwgFileIsnTPartOfTh", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Velvavex4Plant3DTheCurrentDwgFilesIsnTPartOfT() As String
            Get
                Return ResourceManager.GetString("Velvavex4Plant3DTheCurrentDwgFilesIsnTPartOfT", resourceCulture)
            End Get
        End Property


        Friend ReadOnly Property VELVAVEXPlugInForAutoCADERRORX0() As String
            Get
                Return ResourceManager.GetString("VELVAVEXPlugInForAutoCADERRORX0", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property VerticalPipeSupportWithConfigNoX0NotPossib() As String
            Get
                Return ResourceManager.GetString("VerticalPipeSupportWithConfigNoX0NotPossib", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property WarningSupportDoesnTExistInTheVELVAVEXProject() As String
            Get
                Return ResourceManager.GetString("WarningSupportDoesnTExistInTheVELVAVEXProject", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property with_type_71() As String
            Get
                Return ResourceManager.GetString("with_type_71", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property with_type_72() As String
            Get
                Return ResourceManager.GetString("with_type_72", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0CommandCanceled() As String
            Get
                Return ResourceManager.GetString("X0CommandCanceled", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0PlaceDRALAVIKPartX1() As String
            Get
                Return ResourceManager.GetString("X0PlaceDRALAVIKPartX1", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property X0X1M_DocIsNothing() As String
            Get
                Return ResourceManager.GetString("X0X1M_DocIsNothing", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
