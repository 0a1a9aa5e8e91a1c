Option Strict On
Option Explicit On

Namespace My.Resources

    'A strongly-typed resource class, for looking up localized strings and images.
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),  _
     Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(),  _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>  _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Private resourceCulture As Global.System.Globalization.CultureInfo

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Belritro.Simplebim.Editor.Addons.IDAICE.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property

        Friend ReadOnly Property BUILDING_BODIES() As String
            Get
                Return ResourceManager.GetString("BUILDING_BODIES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property camera_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("camera_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property data_ok() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_ok", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property data_stop() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_stop", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property data_warn() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("data_warn", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property door_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("door_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ModelNameLabel() As String
            Get
                Return ResourceManager.GetString("ModelNameLabel", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property help_s() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("help_s", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property import() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("import", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_BUILDINGBODY() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_BUILDINGBODY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_CURTAINWALLSEXTERNAL() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_CURTAINWALLSEXTERNAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_CURTAINWALLSTRANSPARENT() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_CURTAINWALLSTRANSPARENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_DOORSFOUND() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_DOORSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_DOORSTANDALONE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_DOORSTANDALONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_OVERLAPSPACES() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_OVERLAPSPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_SLABSFOUND() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_SLABSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_SLABTYPE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_SLABTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_SPACEGEOMETRY() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_SPACEGEOMETRY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_SPACESFOUND() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_SPACESFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_SPACESNAMES() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_SPACESNAMES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WALLCOMPOSITE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WALLCOMPOSITE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WALLEXTERNAL() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WALLEXTERNAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WALLSCONSTYPE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WALLSCONSTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WALLSFOUND() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WALLSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WINDOWPLACEMENT() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WINDOWPLACEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WINDOWSCONSTYPE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WINDOWSCONSTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WINDOWSFOUND() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WINDOWSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_AUTO_WINDOWSTANDALONE() As String
            Get
                Return ResourceManager.GetString("INFO_AUTO_WINDOWSTANDALONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_MANUAL_BSTOREY() As String
            Get
                Return ResourceManager.GetString("INFO_MANUAL_BSTOREY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_MANUAL_MISSINGSPACES() As String
            Get
                Return ResourceManager.GetString("INFO_MANUAL_MISSINGSPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_MANUAL_OBJECTMISSUSE() As String
            Get
                Return ResourceManager.GetString("INFO_MANUAL_OBJECTMISSUSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property INFO_MANUAL_ONESTOREYHIGH() As String
            Get
                Return ResourceManager.GetString("INFO_MANUAL_ONESTOREYHIGH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property info_s() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info_s", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property ReportTitle() As String
            Get
                Return ResourceManager.GetString("ReportTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property lpPdfError() As String
            Get
                Return ResourceManager.GetString("lpPdfError", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MAIN_TITLE_OK() As String
            Get
                Return ResourceManager.GetString("MAIN_TITLE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MAIN_TITLE_STOP() As String
            Get
                Return ResourceManager.GetString("MAIN_TITLE_STOP", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MAIN_TITLE_WARNING() As String
            Get
                Return ResourceManager.GetString("MAIN_TITLE_WARNING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property MANUAL_CHECKING() As String
            Get
                Return ResourceManager.GetString("MANUAL_CHECKING", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property model_clean_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("model_clean_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_CURTAIN_WALLS() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_CURTAIN_WALLS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_DOORS() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_DOORS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_SLABS() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_SLABS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_SPACES() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_SPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_WALLS() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_WALLS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property OBJECT_TYPE_WINDOWS() As String
            Get
                Return ResourceManager.GetString("OBJECT_TYPE_WINDOWS", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property ok_s() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("ok_s", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PDFFilesFilter() As String
            Get
                Return ResourceManager.GetString("PDFFilesFilter", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_BUILDINGBODY() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_BUILDINGBODY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_CURTAINWALLSEXTERNAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT_NOT_EVALUATED() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_CURTAINWALLSTRANSPARENT_NOT_EVALUATED", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_DOORSFOUND() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_DOORSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_DOORSTANDALONE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_DOORSTANDALONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_OVERLAPSPACES() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_OVERLAPSPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_SLABSFOUND() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_SLABSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_SLABTYPE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_SLABTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_SPACEGEOMETRY() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_SPACEGEOMETRY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_SPACESFOUND() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_SPACESFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_SPACESNAMES() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_SPACESNAMES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WALLCOMPOSITE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WALLCOMPOSITE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WALLEXTERNAL() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WALLEXTERNAL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WALLSCONSTYPE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WALLSCONSTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WALLSFOUND() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WALLSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WINDOWPLACEMENT() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WINDOWPLACEMENT", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WINDOWSCONSTYPE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WINDOWSCONSTYPE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WINDOWSFOUND() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WINDOWSFOUND", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_AUTO_WINDOWSTANDALONE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_AUTO_WINDOWSTANDALONE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_MANUAL_BSTOREY() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_MANUAL_BSTOREY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_MANUAL_MISSINGSPACES() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_MANUAL_MISSINGSPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_MANUAL_OBJECTMISSUSE() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_MANUAL_OBJECTMISSUSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property REQUIREMENT_MANUAL_ONESTOREYHIGH() As String
            Get
                Return ResourceManager.GetString("REQUIREMENT_MANUAL_ONESTOREYHIGH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_BUILDINGBODY_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_BUILDINGBODY_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_BUILDINGBODY_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_BUILDINGBODY_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSEXTERNAL_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSEXTERNAL_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSEXTERNAL_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSTRANSPARENT_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_CURTAINWALLSTRANSPARENT_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_CURTAINWALLSTRANSPARENT_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_DOORSFOUND_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_DOORSFOUND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_DOORSFOUND_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_DOORSFOUND_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_DOORSTANDALONE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_DOORSTANDALONE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_DOORSTANDALONE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_DOORSTANDALONE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_OVERLAPSPACES_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_OVERLAPSPACES_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_OVERLAPSPACES_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_OVERLAPSPACES_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABSFOUND_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABSFOUND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABSFOUND_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABSFOUND_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABTYPE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABTYPE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABTYPE_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABTYPE_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABTYPE_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABTYPE_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SLABTYPE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SLABTYPE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACEGEOMETRY_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACEGEOMETRY_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACEGEOMETRY_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACEGEOMETRY_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACEGEOMETRY_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACEGEOMETRY_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESFOUND_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESFOUND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESFOUND_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESFOUND_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESNAMES_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESNAMES_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESNAMES_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESNAMES_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESNAMES_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESNAMES_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_SPACESNAMES_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_SPACESNAMES_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLCOMPOSITE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLCOMPOSITE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLCOMPOSITE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLCOMPOSITE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLEXTERNAL_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLEXTERNAL_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLEXTERNAL_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLEXTERNAL_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLEXTERNAL_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLEXTERNAL_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLEXTERNAL_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLEXTERNAL_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSCONSTYPE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSCONSTYPE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSCONSTYPE_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSCONSTYPE_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSCONSTYPE_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSCONSTYPE_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSCONSTYPE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSCONSTYPE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSFOUND_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSFOUND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WALLSFOUND_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WALLSFOUND_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWPLACEMENT_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWPLACEMENT_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWPLACEMENT_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWPLACEMENT_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSCONSTYPE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSCONSTYPE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSCONSTYPE_ERROR2() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSCONSTYPE_ERROR2", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSCONSTYPE_ERROR3() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSCONSTYPE_ERROR3", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSCONSTYPE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSCONSTYPE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSFOUND_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSFOUND_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSFOUND_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSFOUND_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSTANDALONE_ERROR() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSTANDALONE_ERROR", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_AUTO_WINDOWSTANDALONE_OK() As String
            Get
                Return ResourceManager.GetString("RESULT_AUTO_WINDOWSTANDALONE_OK", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_MANUAL_BSTOREY() As String
            Get
                Return ResourceManager.GetString("RESULT_MANUAL_BSTOREY", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_MANUAL_MISSINGSPACES() As String
            Get
                Return ResourceManager.GetString("RESULT_MANUAL_MISSINGSPACES", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_MANUAL_OBJECTMISSUSE() As String
            Get
                Return ResourceManager.GetString("RESULT_MANUAL_OBJECTMISSUSE", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property RESULT_MANUAL_ONESTOREYHIGH() As String
            Get
                Return ResourceManager.GetString("RESULT_MANUAL_ONESTOREYHIGH", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property results() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("results", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property slab_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("slab_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property space_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("space_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property stop_s() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("stop_s", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PdfSaveDialogTitle() As String
            Get
                Return ResourceManager.GetString("PdfSaveDialogTitle", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property validate() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("validate", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property VALUES_FROM_MODEL() As String
            Get
                Return ResourceManager.GetString("VALUES_FROM_MODEL", resourceCulture)
            End Get
        End Property

        Friend ReadOnly Property wall_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wall_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property wall_edit_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("wall_edit_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property warn_s() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("warn_s", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property window_32() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("window_32", resourceCulture), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property PdfExtension() As String
            Get
                Return ResourceManager.GetString("PdfExtension", resourceCulture)
            End Get
        End Property
    End Module
End Namespace
