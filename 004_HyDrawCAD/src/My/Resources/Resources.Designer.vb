Option Strict On
Option Explicit On


Namespace My.Resources

    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "4.0.0.0"), _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        '<summary>
        '  Returns the cached ResourceManager instance used by this class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("HyDrawCAD.Resources", GetType(Resources).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property

        '<summary>
        '  Overrides the current thread's CurrentUICulture property for all
        '  resource lookups using this strongly typed resource class.
        '</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)> _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set(ByVal value As Global.System.Globalization.CultureInfo)
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property _1_match_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("_1_match_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property About_Background() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("About_Background", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add_New_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Add_New_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Add_New_Properties_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Add_New_Properties_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Add_Symbol_Port_Library_32_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Add_Symbol_Port_Library_32_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AddDisplayFormatLibrary_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddDisplayFormatLibrary_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AddSolenoidIDLibrary_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddSolenoidIDLibrary_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AddSolenoidInfo_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddSolenoidInfo_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AddSolenoidInfo_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AddSolenoidInfo_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Align_External_Port_Names_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Align_External_Port_Names_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Align_Symbol_Ports_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Align_Symbol_Ports_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Align_Symbols_Left_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Align_Symbols_Left_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Auto_Connect_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_Connect_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Auto_Connect_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Auto_Connect_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property AutoCAD_Help_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("AutoCAD_Help_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Change_Text_Height_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Change_Text_Height_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Change_Text_Height_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Change_Text_Height_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Check_Design_Status_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Check_Design_Status_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Check_Image() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Check_Image", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Collate_CAD_Files_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Collate_CAD_Files_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Collate_CAD_Files_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Collate_CAD_Files_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Collate_Document_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Collate_Document_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Collate_Document_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Collate_Document_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Component_Data_Available_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Component_Data_Available_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Contact_Info_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Contact_Info_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Convert_to_HyDraw_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Convert_to_HyDraw_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Convert_to_HyDraw16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Convert_to_HyDraw16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Copy_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Copy_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Create_Hose_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Create_Hose_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Create_Solenoid_Actuation_Chart_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Create_Solenoid_Actuation_Chart_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property dash_text() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("dash_text", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Dashed_Fluid_Line_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Dashed_Fluid_Line_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Data_Access_Settings_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Data_Access_Settings_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Data_Access_Settings_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Data_Access_Settings_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Delete_Symbol_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Delete_Symbol_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DeleteSymbol() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DeleteSymbol", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DeleteSymbol_Only16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DeleteSymbol_Only16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Denied_Cross() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Denied_Cross", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property DesignNote_Hide() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignNote_Hide", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DesignNote_Hide_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignNote_Hide_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property DesignNoteList() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("DesignNoteList", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property dwg() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("dwg", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Jumping_Reference() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Jumping_Reference", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Jumping_Reference_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Jumping_Reference_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Properties_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Properties_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Solenoid_Info_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Solenoid_Info_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Solenoid_Info_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Solenoid_Info_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Symbol_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Symbol_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Symbol_Port_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Symbol_Port_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Symbol_Port_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Symbol_Port_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Symbol_Port_32_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Symbol_Port_32_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Symbol_Port_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Symbol_Port_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Title_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Title_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Edit_Title_Properties_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Edit_Title_Properties_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Envelope_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Envelope_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Envelope_321() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Envelope_321", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ERP_Interface_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ERP_Interface_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ERPInterface() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ERPInterface", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ERPInterface32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ERPInterface32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property estimatemanifoldcost() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("estimatemanifoldcost", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Export_to_MDTools_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Export_to_MDTools_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Export_to_MDTools_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Export_to_MDTools_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Find_Jumping_Reference() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Find_Jumping_Reference", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Find_Jumping_Reference_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Find_Jumping_Reference_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Flip_Horizontal_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Flip_Horizontal_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Flip_Vertical_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Flip_Vertical_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Fluid_Line_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Fluid_Line_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Go_to_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Go_to_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Goto_ralvoVikManifolds_b() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Goto_ralvoVikManifolds_b", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Help() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Help", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Hose_List() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Hose_List", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property HyDraw_User_Manual_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDraw_User_Manual_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property HyDrawCAD2017_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDrawCAD2017_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property HyDrawCAD2017_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("HyDrawCAD2017_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert__Envelope_16_n_i322() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert__Envelope_16_n_i322", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert__Envelope_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert__Envelope_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_a_Connection_Point_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_a_Connection_Point_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_a_Connection_Point_32_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_a_Connection_Point_32_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_From_Library_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_From_Library_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_From_Library_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_From_Library_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_From_Part_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_From_Part_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Gauge_Port_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Gauge_Port_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_GaugePort() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_GaugePort", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Jumping_Reference() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Jumping_Reference", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Jumping_Reference_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Jumping_Reference_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Orifice_Disc() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Orifice_Disc", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Orifice_Disc_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Orifice_Disc_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Orifice_Disc_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Orifice_Disc_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Symbol_Port_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Symbol_Port_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Symbol_Port_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Symbol_Port_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Terminator_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Terminator_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Title_Block_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Title_Block_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insert_Title_Block_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insert_Title_Block_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insertion_point_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insertion_point_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Insertion_point_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Insertion_point_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Internet_Settings_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Internet_Settings_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Internet_Settings_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Internet_Settings_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ISO_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ISO_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ISO_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ISO_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ISOBuildingBlocks_32_24_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("ISOBuildingBlocks_32_24_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property LicenseAgreemnetInfo() As String
            Get
                Return ResourceManager.GetString("LicenseAgreemnetInfo", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Match_Connection_Properties_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Match_Connection_Properties_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Match_Connection_Properties_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Match_Connection_Properties_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Merge_Connection_Line_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Merge_Connection_Line_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Merge_Connection_Line_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Merge_Connection_Line_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Move_Symbol_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Move_Symbol_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Move_Symbol_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Move_Symbol_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Move_Symbol16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Move_Symbol16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Net_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Net_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Options_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Options_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Options_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Options_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Parts_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Parts_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Parts_List_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Parts_List_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Port_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Port_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Port_List_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Port_List_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property ProductID() As String
            Get
                Return ResourceManager.GetString("ProductID", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ProductLicenseVersion() As String
            Get
                Return ResourceManager.GetString("ProductLicenseVersion", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property Purge_Data_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Purge_Data_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Purge_Price_Data_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Purge_Price_Data_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Purge_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Purge_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Reassign_Hose_ID() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Reassign_Hose_ID", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Reassign_Item_ID_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Reassign_Item_ID_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Recreate_Balloon_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Recreate_Balloon_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Refresh_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Refresh_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Request_Manifold_Quote_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Request_Manifold_Quote_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Clockwise_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Clockwise_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Clockwise_Only16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Clockwise_Only16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Counter_Clockwise_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Counter_Clockwise_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Counter_Clockwise_Only16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Counter_Clockwise_Only16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Text_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Text_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Rotate_Text_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Rotate_Text_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Schematic_Check___32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Schematic_Check___32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Schematic_Check_16() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("Schematic_Check_16", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Schematic_Check_161() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Schematic_Check_161", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Show_Hide_Port_Name_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Show_Hide_Port_Name_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Show_Hide_Properties_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Show_Hide_Properties_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Show_Hide_Properties_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Show_Hide_Properties_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property singletext_32() As System.Drawing.Bitmap
            Get
                Dim obj As Object = ResourceManager.GetObject("singletext_32", resourceCulture)
                Return CType(obj, System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Stack_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Stack_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Stack_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Stack_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Stretch_Connection_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Stretch_Connection_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Stretch_Connection_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Stretch_Connection_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Stretch_Connection_Only16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Stretch_Connection_Only16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Submit_Circuit_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Submit_Circuit_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Submit_Circuit_32_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Submit_Circuit_32_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Subscription_Information_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Subscription_Information_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Terms_of_Usage_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Terms_of_Usage_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Text() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Text", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Unit_Converter() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Unit_Converter", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Universal_Line_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Universal_Line_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property unstack_symbols_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("unstack_symbols_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Update_Drawing() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Update_Drawing", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Update_Drawing_16() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Update_Drawing_16", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Update_Drawing_32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Update_Drawing_32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Update_Property_List_16_n_i32() As System.Drawing.Icon
            Get
                Dim obj As Object = ResourceManager.GetObject("Update_Property_List_16_n_i32", resourceCulture)
                Return CType(obj, System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
