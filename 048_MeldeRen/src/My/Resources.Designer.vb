Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("MeldeRen.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property PlaceHolderIcon() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("PlaceHolderIcon"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property _32_settingsArrow() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("_32_settingsArrow"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property calendar() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("calendar"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property change_month() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("change_month"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property connect() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("connect"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property directives() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("directives"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property distribution() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("distribution"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property distribution_settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("distribution_settings"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property edit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("edit"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property financial_report() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("financial_report"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_list_32_concise() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_list_32_concise"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_search_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_search_32"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property icons8_start_32_dark() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("icons8_start_32_dark"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property linkSheet() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("linkSheet"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property manage_instructions() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("manage_instructions"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property manage_layouts() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("manage_layouts"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mappingTool() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mappingTool"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property mapping_tool() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("mapping_tool"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property new_layout() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("new_layout"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property quick_generate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("quick_generate"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property quickedit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("quickedit"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property quickgenerate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("quickgenerate"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh_data() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh_data"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property refresh_data1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("refresh_data1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property repTreeFull() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("repTreeFull"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reportTree() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reportTree"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property reporting_tree() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("reporting_tree"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property save() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("save"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property select_instructions() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("select_instructions"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property send_now() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("send_now"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property server_settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("server_settings"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property settings() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("settings"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property task_panel() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("task_panel"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property what_if() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("what_if"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property what_if1() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("what_if1"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property WizardIcon() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("WizardIcon"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property new_layout_ico() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("new_layout_ico"), System.Drawing.Icon)
            End Get
        End Property
    End Module
End Namespace
