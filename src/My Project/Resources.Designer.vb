Namespace My.Resources

    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("CynoZa.My.Resources.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Actions_system_run_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Actions_system_run_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Add_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Add_24x24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Check_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Check_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ClearAll_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ClearAll_24x24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CynoZa_Plus_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CynoZa_Plus_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CynoZa_Plus_32x32() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CynoZa_Plus_32x32"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property CynoZa_Plus_BO_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("CynoZa_Plus_BO_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Delete_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Delete_24x24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property delete_page_folded_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("delete_page_folded_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Edit_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Edit_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Files_icon_12x12() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Files_icon_12x12"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Files_icon_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Files_icon_24x24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Folder_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Go_back_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Go_back_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info_przezroczyste() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info_przezroczyste"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Internet_Options_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Internet_Options_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Log_Out_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Log_Out_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property logo_biale() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("logo_biale"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property nowaWersja() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("nowaWersja"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property page_copy_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("page_copy_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PasswordEye() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PasswordEye"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Save_24x24() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Save_24x24"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Sfera_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Sfera_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property sql_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("sql_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property switch_off_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("switch_off_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property switch_on_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("switch_on_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Synchronize_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Synchronize_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property Tool_Copy_icon_16x16() As Global.System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Tool_Copy_icon_16x16"), Global.System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
