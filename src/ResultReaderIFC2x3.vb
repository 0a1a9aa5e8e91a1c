' Reads property values from an IFC file that the user picks and writes them into the rows of the
' active model's space tables through an IFC engine, then reloads the view and classifies the new
' columns. LoadIfcFile opens the engine model and calls ReadEntities inside a Try, so the engine
' model is closed even when reading fails. ReadEntities collects the tables classified under the
' IfcSpace hierarchy and sets the file's units through SetModelUnits. For each table it rebuilds
' _rowsByKey and walks that table's extent in the file. ReadInstanceProperties follows each
' instance to its property sets and properties, and AddResultValue writes every value as a cell.
' dModel is valid only between open and close, and SetModelUnits must run before any
' AddResultValue, because the conversions read _volume.
Imports Belritro.Simplebim.Developer.Core.Application
Imports Belritro.Simplebim.Developer.Core.DataCube
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModelView
Imports Belritro.Simplebim.Developer.Core.DataCube.Identification
Imports Belritro.Simplebim.Developer.Core.Units
Imports Belritro.Simplebim.Developer.Desktop.Players
Imports Belritro.Simplebim.Editor.Desktop.Common.Broker.Frame
Imports System.Runtime.InteropServices

Partial Public Class ResultReaderIFC2x3

#Region "Variables"

    ' Variables
    Private dModel As Int64
    Private _power As PowerUnit
    Private SchemaPath As String
    ''' <summary>
    ''' Maps the key text stored in each row to that row, for the table being read at the moment.
    ''' FillRowLookup replaces it for every table.
    ''' </summary>
    Private _rowsByKey As Dictionary(Of String, Row)
    ' Model
    Private WithEvents _player As SingleModelPlayer
    Private _model As DataModel.Model
    Private _modelView As DataModelView.ModelView
    ''' <summary>
    ''' The space classification and the classification that LoadIfcFile adds to each result column
    ''' are both looked up again on every ReadEntities run.
    ''' </summary>
    Private _spaceclasses As ClassificationBase
    Private _sebcodeclasses As ClassificationBase
    ''' <summary>
    ''' Maps each "set.property" key to the identity of its column. It is reset on every
    ''' ReadEntities run, and LoadIfcFile later walks it to classify the columns.
    ''' </summary>
    Private SpaceNames As Dictionary(Of String, SemanticIdentity)
    Private IDSpaceNames As Dictionary(Of String, RowViewCollection)
    ''' <summary>
    ''' The unit fields are filled by SetModelUnits from the file's unit entities, with defaults for
    ''' any that are missing.
    ''' </summary>
    Private _temp As TemperatureUnit
    Private _time As TimeUnit
    Private _volumetricflow As VolumetricFlowrateUnit
    Private _volume As VolumeUnit
#End Region

#Region "Read Results File"

    ''' <summary>
    ''' Captures the active model and model view once, so the reader always works on the model that
    ''' was active when it was created.
    ''' </summary>
    Friend Sub New()
        _player = ModelPlayer
        _model = _player.ActiveModel
        _modelView = _player.ActiveModelView.ModelView
    End Sub

    ''' <summary>
    ''' Lets the user pick the file, opens it in the engine, reads the results into the model,
    ''' closes the engine model, reloads the view and then classifies every result column of the
    ''' IfcSpace table.
    ''' </summary>
    Friend Sub LoadIfcFile()
        Dim thetable As DataModel.Table
        Dim spacetable As TableView
        Dim fileToOpen As String = String.Empty

        Dim ofd As New OpenFileDialog()
        ofd.Title = "Select a file in the project folder"
        ofd.FileName = ""
        ofd.DefaultExt = "exe"
        ofd.Filter = "Excited-window files|*.exe*"

        ' Cancelling the dialog returns before anything in the model is touched.
        If ofd.ShowDialog() <> DialogResult.OK Then
            Return
        End If
        fileToOpen = ofd.FileName
        SchemaPath = My.Application.Info.DirectoryPath & "ESBO"

        ' Both names stay pinned until the engine has opened the model.
        Dim fileHandle, schemaHandle As GCHandle
        ' Both strings are pinned, so the engine reads their text at a fixed address during the
        ' call. The handles are freed right after it returns.
        dModel = IfcEngine.sdaiOpenModelBNUnicode(1, TransformStringtoInt64(fileToOpen, fileHandle), TransformStringtoInt64(SchemaPath, schemaHandle))
        fileHandle.Free()
        schemaHandle.Free()
        ' When the engine cannot open the file, nothing is read and the view is not reloaded.
        If dModel = 0 Then Return
        Try
            ReadEntities()
        Finally
            ' Every handle taken from dModel is used inside ReadEntities, before the model is
            ' closed here, also when reading fails.
            IfcEngine.sdaiCloseModel(dModel)
        End Try
        ' The view is reloaded first, so the newly added columns exist in the filtered table view
        ' before they are classified.
        _player.ReloadActiveModelView(True, False)

        thetable = _model.Tables.Item("IfcSpace")
        spacetable = _player.ActiveModelView.ModelView.FilteredInTables("IfcSpace")
        ' Identities whose column does not exist in the IfcSpace table, because their values went
        ' only into other space tables, are skipped.
        For Each space As SemanticIdentity In SpaceNames.Values
            'sebcodes in table space 
            Dim column As ColumnBase = thetable.Columns(space.Key)
            If column IsNot Nothing Then
                Dim columnview As ColumnView = spacetable.InScopeColumns(column.Key)
                spacetable.ColumnClassifications.Add(_sebcodeclasses, columnview)
            End If
        Next
    End Sub

    ' Read Entities from model
    Private Sub ReadEntities()
        ' Walks every table under the IfcSpace inheritance hierarchy and feeds each matching
        ' instance in the file to ReadInstanceProperties.
        Dim index As Int64 = 0
        Dim instance As Int64
        Dim extent As Int64
        Dim memberCount As Int64
        Dim spaceTables As List(Of DataModel.Table)

        ' SpaceNames starts empty on each run, so LoadIfcFile classifies only the identities met
        ' in this file.
        If SpaceNames IsNot Nothing Then
            SpaceNames.Clear()
            SpaceNames = Nothing
        End If
        SpaceNames = New Dictionary(Of String, SemanticIdentity)
        _spaceclasses = Belritro.Simplebim.Developer.Core.Libraries.DC.Classifications.GetClassificationIdentity("IDAICE-Space", _model)
        _sebcodeclasses = Belritro.Simplebim.Developer.Core.Libraries.DC.Classifications.GetClassificationIdentity("", _model)
        Dim HierarchyKey As String = String.Empty
        Dim rootClass As ClassificationBase = Nothing
        ' The root classification of the IfcSpace hierarchy decides which tables are read. Without
        ' it, an error is reported and the method returns before the units are set or any row is
        ' touched.
        HierarchyKey = Belritro.Simplebim.Developer.Core.Libraries.IFC4.Classifications.GetInheritanceHierarchyKey("IfcSpace")
        rootClass = _player.Cube.Classifications(HierarchyKey)
        If rootClass Is Nothing Then
            ReportError("Error could not read IDASpace identification")
            Return
        End If

        spaceTables = New List(Of DataModel.Table)
        ' Every table whose classifications include the root key is collected, so tables of
        ' subtypes are read as well as the IfcSpace table itself.
        For Each modelTable As DataModel.Table In _model.Tables
            If modelTable.Classifications.Contains(rootClass.Key) Then
                spaceTables.Add(modelTable)
            End If
        Next

        ' The units must be known before any value is written, because AddResultValue converts
        ' volumes and lengths with them.
        SetModelUnits()

        For Each modelTable As DataModel.Table In spaceTables
            If modelTable.Classifications.Contains(rootClass.Key) Then
                ' The extent is looked up by the table name in upper case, so a table named
                ' "IfcSpace" asks the file for "IFCSPACE". A table name with no entity in the file
                ' gives no members.
                extent = IfcEngine.sdaiGetEntityExtentBN(dModel, modelTable.Name.ToUpper())
                memberCount = IfcEngine.sdaiGetMemberCount(extent)
                ' A table with no instances in the file is skipped without rebuilding the lookup.
                If memberCount > 0 Then
                    ' _rowsByKey is rebuilt for every space table, so an instance in the file is only
                    ' matched against rows of the table whose name selected it.
                    FillRowLookup(modelTable)
                    index = 0
                    While index < memberCount
                        ' Elements are fetched by index from 0 to memberCount - 1, and a zero
                        ' instance is skipped.
                        IfcEngine.engiGetAggrElement(extent, index, 6, instance)
                        If instance <> 0 Then
                            ReadInstanceProperties(instance)
                        End If
                        index += 1
                    End While
                End If
            End If
        Next
    End Sub

    ' Add the property values of an instance to the matching row
    Private Sub ReadInstanceProperties(instance As Int64)
        ' Follows the path instance, relation aggregate, relation, property set, property
        ' aggregate, property. Each step that is missing or of the wrong entity ends that branch
        ' quietly.
        Dim relations As Int64
        Dim relationCount As Int64 = 0
        Dim relationIndex As Int64 = 0
        Dim relation As Int64 = 0
        Dim propertySetName As String = String.Empty

        ' An instance without the relation aggregate has no values to write.
        If IfcEngine.sdaiGetAttrBN(instance, "", 2, relations) = 0 Then
            Return
        End If
        relationCount = IfcEngine.sdaiGetMemberCount(relations)
        While relationIndex < relationCount
            IfcEngine.engiGetAggrElement(relations, relationIndex, 6, relation)
            ' Only relations of the expected entity are followed. Others in the same aggregate are
            ' passed over.
            If IsInstanceOfEntity(relation, "") Then
                Dim propertySet As Int64 = 0
                If IfcEngine.sdaiGetAttrBN(relation, "", 6, propertySet) <> 0 AndAlso IsInstanceOfEntity(propertySet, "") Then
                    propertySetName = String.Empty
                    propertySetName = getADBValueAsString(propertySet, "")
                    ' A set with no name is skipped, because its name becomes the first half of
                    ' the column key.
                    If Not String.IsNullOrEmpty(propertySetName) Then
                        Dim properties As Int64 = 0
                        Dim propertyCount As Int64 = 0
                        If IfcEngine.sdaiGetAttrBN(propertySet, "", 2, properties) <> 0 Then
                            propertyCount = IfcEngine.sdaiGetMemberCount(properties)
                            Dim propertyIndex As Int64 = 0
                            While propertyIndex < propertyCount
                                Dim prop As Int64 = 0
                                IfcEngine.engiGetAggrElement(properties, propertyIndex, 6, prop)
                                If IsInstanceOfEntity(prop, "") Then
                                    Dim propertyName As String = String.Empty
                                    propertyName = getADBValueAsString(prop, "")
                                    ' A property with no name is skipped for the same reason,
                                    ' since it forms the second half of the key.
                                    If Not String.IsNullOrEmpty(propertyName) Then
                                        Dim typePath As String = String.Empty
                                        Dim value As Object = GetADBValueAsVariant(prop, typePath)
                                        ' A Nothing value, either because the attribute is missing
                                        ' or because its type code is not handled, writes no cell.
                                        If value IsNot Nothing Then
                                            Dim spaceKey As String = String.Empty
                                            Dim spaceRow As DataModel.Row = Nothing
                                            spaceKey = getADBValueAsString(instance, "")
                                            ' The key is read from the space instance again for
                                            ' each property. An empty key, or one with no row in
                                            ' _rowsByKey, drops the value without a warning.
                                            If Not String.IsNullOrEmpty(spaceKey) AndAlso _rowsByKey.ContainsKey(spaceKey) Then
                                                spaceRow = _rowsByKey(spaceKey)
                                                AddResultValue(spaceRow.Table, spaceRow, propertySetName, propertyName, value, typePath, _model)
                                            End If
                                        End If
                                    End If
                                End If
                                propertyIndex += 1
                            End While
                        End If
                    End If
                End If
            End If
            relationIndex += 1
        End While
    End Sub

    Private Function IsInstanceOfEntity(Instance As Int64, entityName As String) As Boolean
        Dim instclass As Int64 = 0
        ' The engine gives the address of the instance's entity name as ANSI text, or zero when
        ' the instance has no class.
        instclass = IfcEngine.engiGetInstanceClassInfo(Instance)
        ' True only when the instance's entity name equals entityName, ignoring case. An
        ' instance with no class info gives False.
        If instclass <> 0 AndAlso Marshal.PtrToStringAnsi(New IntPtr(instclass)).ToUpper() = entityName.ToUpper() Then
            IsInstanceOfEntity = True
        Else
            IsInstanceOfEntity = False
        End If
    End Function

    ' GetAttribute returns value of the instance placed in the model HANDLE AttributeName
    Private Function GetADBValueAsVariant(Instance As Int64, ByRef PathAttribute As String) As Object
        Dim Value As Object = Nothing
        Dim adbvalue As Int64 = 0
        Dim pValue As Int64 = 0
        Dim dValue As Double = 0
        Dim adbtype As Int64

        ' When the attribute is absent, PathAttribute is left as the caller passed it and Nothing
        ' is returned.
        If IfcEngine.sdaiGetAttrBN(Instance, "", 1, adbvalue) = 0 Then
            Return Nothing
        End If
        ' The type path is set before the type is checked, so it is filled even when the type code
        ' is not handled and the value stays Nothing.
        PathAttribute = NewStringFromPointer(IfcEngine.sdaiGetADBTypePath(adbvalue, 0))
        adbtype = IfcEngine.sdaiGetADBType(adbvalue)
        ' Each code picks how the value is read. Code 7 fills an Int64 and code 9 a Double, which
        ' AddResultValue turns into Integer and Decimal columns. Codes 10 and 11 are read as
        ' Unicode text, and any other code returns Nothing.
        Select Case adbtype
            Case 4
                Dim pBoolean As Int64
                IfcEngine.sdaiGetADBValue(adbvalue, 11, pBoolean)
                Dim booleanValue As String = ADBValueToString(pBoolean)
                If booleanValue = "" Then
                    Value = False
                ElseIf booleanValue = "" Then
                    Value = True
                End If
            Case 5
                ' The enumeration text has dots trimmed from both ends. For example, ".ON."
                ' becomes "ON".
                Dim trimChar As Char = "."c
                If NewStringFromPointer(IfcEngine.sdaiGetADBTypePath(adbvalue, 0)) <> "" Then
                    IfcEngine.sdaiGetADBValue(adbvalue, 5, pValue)
                    Value = ADBValueToString(pValue).TrimEnd(trimChar).TrimStart(trimChar)
                Else
                    IfcEngine.sdaiGetADBValue(adbvalue, 11, pValue)
                    Dim logicalValue As String = ADBValueToString(pValue)
                    If logicalValue = "" Then
                        Value = LogicalType.[True]
                    ElseIf logicalValue = "" Then
                        Value = LogicalType.[False]
                    ElseIf logicalValue = "" Then
                        Value = LogicalType.Unknown
                    Else
                        ' Logical text that matches none of the known values is reported and
                        ' stored as Unknown, so the property still gets a cell.
                        ReportReaderWarning(String.Format("", logicalValue, "", ""))
                        Value = LogicalType.Unknown
                    End If
                End If
            Case 7
                IfcEngine.sdaiGetADBValue(adbvalue, 7, pValue)
                Value = pValue
            Case 8
                IfcEngine.sdaiGetADBValue(adbvalue, 11, pValue)
                Dim logicalValue As String = ADBValueToString(pValue)
                If logicalValue = "" Then
                    Value = LogicalType.[True]
                ElseIf logicalValue = "" Then
                    Value = LogicalType.[False]
                ElseIf logicalValue = "" Then
                    Value = LogicalType.Unknown
                Else
                    ReportReaderWarning(String.Format("", logicalValue, "", ""))
                    Value = LogicalType.Unknown
                End If
            Case 9
                IfcEngine.sdaiGetADBValue(adbvalue, 9, dValue)
                Value = dValue
            Case 10
                Value = GetADBStringValue(adbvalue)
            Case 11
                Value = GetADBStringValue(adbvalue)
        End Select
        Return Value
    End Function

    ' Returns string value of given attribute
    Private Function getADBValueAsString(instance As Int64, attributename As String) As String
        Dim adbvalue As Int64 = 0
        If IfcEngine.sdaiGetAttrBN(instance, attributename, 11, adbvalue) = 0 Then
            getADBValueAsString = String.Empty
        Else
            getADBValueAsString = ADBValueToString(adbvalue)
        End If
    End Function

    ''' <summary>
    ''' Reads a value container as Unicode text. A zero pointer from the engine gives String.Empty.
    ''' </summary>
    Private Function GetADBStringValue(instance As Int64) As String
        Dim attributevalue As Int64 = 0
        IfcEngine.sdaiGetADBValue(instance, 11, attributevalue)
        If attributevalue <> 0 Then
            GetADBStringValue = ADBValueToString(attributevalue)
        Else
            GetADBStringValue = String.Empty
        End If
    End Function

    ' Returns string value of given database pointer
    Private Function ADBValueToString(pValueString As Int64) As String
        ' A non-zero pointer is read as UTF-16 text up to the first null character.
        If pValueString = 0 Then
            ADBValueToString = String.Empty
        Else
            ADBValueToString = Marshal.PtrToStringUni(New IntPtr(pValueString))
        End If
    End Function

    ''' <summary>
    ''' Rebuilds _rowsByKey from the rows of one table. A Nothing table leaves it empty, rows
    ''' without the key field are left out, and for a duplicate key the first row is kept and the
    ''' later one is reported.
    ''' </summary>
    Private Sub FillRowLookup(spaceTable As DataModel.Table)
        If _rowsByKey IsNot Nothing Then
            _rowsByKey.Clear()
            _rowsByKey = Nothing
        End If
        _rowsByKey = New Dictionary(Of String, Row)
        If spaceTable Is Nothing Then
            Return
        End If
        For Each tableRow As DataModel.Row In spaceTable.Rows
            Dim key As String = String.Empty
            If tableRow.Helper.TryGetString("", key) Then
                If _rowsByKey.ContainsKey(key) Then
                    ReportReaderWarning("" & key)
                Else
                    _rowsByKey.Add(key, tableRow)
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Pins the value and returns its address; the caller frees the handle once the address is no
    ''' longer read.
    ''' </summary>
    Private Function TransformStringtoInt64(value As Object, ByRef handle As GCHandle) As Int64
        handle = GCHandle.Alloc(value, GCHandleType.Pinned)
        ' For a pinned String, AddrOfPinnedObject points at its first UTF-16 character, which is
        ' the form the Unicode open call reads.
        Dim address As Int64 = handle.AddrOfPinnedObject().ToInt64()
        Return address
    End Function

    ''' <summary>
    ''' A zero pointer gives String.Empty, so an unset unit name reads as empty text.
    ''' </summary>
    Private Function NewStringFromPointer(Pointer As Int64) As String
        Return If(NewStringFromPointerAnsi(Pointer), String.Empty)
    End Function

    ' pointer = memory address
    Public Function NewStringFromPointerAnsi(pointer As Int64) As String
        Dim value As String = Nothing

        ' A zero pointer gives Nothing, which NewStringFromPointer turns into String.Empty.
        If pointer <> 0 Then
            value = Marshal.PtrToStringAnsi(New IntPtr(pointer))
        End If

        Return value

    End Function

#End Region

    ''' <summary>
    ''' Reads the file's unit entities and sets the volume, time, power and temperature fields from
    ''' them. The volumetric flow unit is then built from volume and time, and whatever the file
    ''' does not give falls back to a default.
    ''' </summary>
    Private Sub SetModelUnits()
        Dim units As Int64
        Dim unitCount As Int64
        Dim unitIndex As Int64
        Dim pValue As Int64
        Dim unit As Int64
        Dim unitTypeAttribute As String = String.Empty
        Dim nameAttribute As String = String.Empty
        Dim prefixAttribute As String = String.Empty
        Dim lengthDefinition As LengthUnit

        ' The fields are cleared first, so units from a previously read file never carry over.
        _volume = Nothing
        _time = Nothing
        _power = Nothing
        _volumetricflow = Nothing
        _temp = Nothing
        Dim tableA As DataModel.Table = _model.Tables.Item("")
        Dim tableB As DataModel.Table = _model.Tables.Item("")
        Dim tableC As DataModel.Table = _model.Tables.Item("")
        units = IfcEngine.sdaiGetEntityExtentBN(dModel, "".ToUpper())
        unitTypeAttribute = ""
        nameAttribute = ""
        prefixAttribute = ""
        unitCount = IfcEngine.sdaiGetMemberCount(units)
        ' For each unit, the type attribute is read as text and chooses the parser. Units of any
        ' other type are passed over.
        If unitCount > 0 Then
            unitIndex = 0
            While unitIndex < unitCount
                unit = 0
                IfcEngine.engiGetAggrElement(units, unitIndex, 6, unit)
                If unit <> 0 Then
                    Dim unitType As String = String.Empty
                    Dim unitName As String = String.Empty
                    Dim unitPrefix As String = String.Empty
                    IfcEngine.sdaiGetAttrBN(unit, unitTypeAttribute, 10, pValue)
                    If pValue <> 0 Then
                        unitType = NewStringFromPointer(pValue)
                        ' pValue is set back to zero after each read, so the next zero test sees
                        ' only the result of the following read.
                        pValue = 0
                        If Not String.IsNullOrEmpty(unitType) Then
                            If unitType.ToUpper() = "" Then
                                IfcEngine.sdaiGetAttrBN(unit, nameAttribute, 10, pValue)
                                unitName = NewStringFromPointer(pValue)
                                pValue = 0
                                Select Case unitName.ToUpper()
                                    Case ""
                                        IfcEngine.sdaiGetAttrBN(unit, prefixAttribute, 10, pValue)
                                        ' When there is no prefix attribute the length is meters,
                                        ' and an unrecognised prefix also gives meters.
                                        If pValue = 0 Then
                                            lengthDefinition = New LengthUnit(DimensionalUnitName.Meter)
                                        Else
                                            unitPrefix = NewStringFromPointer(pValue)
                                            pValue = 0
                                            If Not String.IsNullOrEmpty(unitPrefix) Then
                                                Select Case unitPrefix.ToUpper()
                                                    Case ""
                                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Centimeter)
                                                    Case ""
                                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Millimeter)
                                                    Case Else
                                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Meter)
                                                End Select
                                            End If
                                        End If
                                    Case ""
                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Foot)
                                    Case ""
                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Inch)
                                    Case ""
                                        lengthDefinition = New LengthUnit(DimensionalUnitName.Yard)
                                End Select
                            ElseIf unitType.ToUpper() = "" Then
                                IfcEngine.sdaiGetAttrBN(unit, nameAttribute, 10, pValue)
                                unitName = NewStringFromPointer(pValue)
                                unitName = unitName.TrimStart("".ToCharArray())
                                unitName = unitName.TrimEnd("".ToCharArray())
                                pValue = 0
                                IfcEngine.sdaiGetAttrBN(unit, prefixAttribute, 10, pValue)
                                If pValue <> 0 Then
                                    unitPrefix = NewStringFromPointer(pValue)
                                    unitPrefix = unitPrefix.TrimStart("".ToCharArray())
                                    unitPrefix = unitPrefix.TrimEnd("".ToCharArray())
                                    pValue = 0
                                End If
                                ' A later unit of the same type overwrites an earlier one. A name
                                ' the parser does not know sets the field back to Nothing, so the
                                ' default below applies.
                                _volume = ParseVolumeUnit(unitName, unitPrefix)
                            ElseIf unitType.ToUpper() = "" Then
                                IfcEngine.sdaiGetAttrBN(unit, nameAttribute, 10, pValue)
                                unitName = NewStringFromPointer(pValue)
                                unitName = unitName.TrimStart("".ToCharArray())
                                unitName = unitName.TrimEnd("".ToCharArray())
                                pValue = 0
                                IfcEngine.sdaiGetAttrBN(unit, prefixAttribute, 10, pValue)
                                If pValue <> 0 Then
                                    unitPrefix = NewStringFromPointer(pValue)
                                    unitPrefix = unitPrefix.TrimStart("".ToCharArray())
                                    unitPrefix = unitPrefix.TrimEnd("".ToCharArray())
                                    pValue = 0
                                End If
                                _power = ParsePowerUnit(unitName, unitPrefix)
                            ElseIf unitType.ToUpper() = "" Then
                                IfcEngine.sdaiGetAttrBN(unit, nameAttribute, 10, pValue)
                                unitName = NewStringFromPointer(pValue)
                                unitName = unitName.TrimStart("".ToCharArray())
                                unitName = unitName.TrimEnd("".ToCharArray())
                                pValue = 0
                                IfcEngine.sdaiGetAttrBN(unit, prefixAttribute, 10, pValue)
                                If pValue <> 0 Then
                                    unitPrefix = NewStringFromPointer(pValue)
                                    unitPrefix = unitPrefix.TrimStart("".ToCharArray())
                                    unitPrefix = unitPrefix.TrimEnd("".ToCharArray())
                                    pValue = 0
                                End If
                                _temp = ParseTemperatureUnit(unitName, unitPrefix)
                            ElseIf unitType.ToUpper() = "" Then
                                IfcEngine.sdaiGetAttrBN(unit, nameAttribute, 10, pValue)
                                unitName = NewStringFromPointer(pValue)
                                unitName = unitName.TrimStart("".ToCharArray())
                                unitName = unitName.TrimEnd("".ToCharArray())
                                pValue = 0
                                IfcEngine.sdaiGetAttrBN(unit, prefixAttribute, 10, pValue)
                                If pValue <> 0 Then
                                    unitPrefix = NewStringFromPointer(pValue)
                                    unitPrefix = unitPrefix.TrimStart("".ToCharArray())
                                    unitPrefix = unitPrefix.TrimEnd("".ToCharArray())
                                    pValue = 0
                                End If
                                _time = ParseTimeUnit(unitName, unitPrefix)
                            End If
                        End If
                    End If
                End If
                unitIndex += 1
            End While
        End If

        ' When the file gives none of these units, the defaults are volume based on meters,
        ' seconds, watts and kelvin.
        If _volume Is Nothing Then
            _volume = New VolumeUnit(DimensionalUnitName.Meter)
        End If
        If _time Is Nothing Then
            _time = New TimeUnit(TimeUnitName.Second)
        End If
        If _power Is Nothing Then
            _power = New PowerUnit(PowerUnitName.Watt)
        End If
        If _temp Is Nothing Then
            _temp = New TemperatureUnit(TemperatureUnitName.Kelvin)
        End If
        ' The flow unit is built only after the defaults are applied, so both of its parts are
        ' set.
        _volumetricflow = New VolumetricFlowrateUnit(_volume, _time)
    End Sub

    ''' <summary>
    ''' An unrecognised unit name gives Nothing. A known name lets the prefix choose the base
    ''' length, and an unrecognised prefix means meters. Some prefixes are reported before being
    ''' mapped. The prefix is compared exactly as given, without changing its case.
    ''' </summary>
    Private Function ParseVolumeUnit(unitName As String, unitPrefix As String) As VolumeUnit
        Dim volume As VolumeUnit
        Select Case unitName.ToUpper()
            Case ""
                Select Case unitPrefix
                    Case ""
                        volume = New VolumeUnit(DimensionalUnitName.Centimeter)
                    Case ""
                        volume = New VolumeUnit(DimensionalUnitName.Millimeter)
                    Case ""
                        volume = New VolumeUnit(DimensionalUnitName.Foot)
                    Case ""
                        volume = New VolumeUnit(DimensionalUnitName.Inch)
                    Case ""
                        volume = New VolumeUnit(DimensionalUnitName.Yard)
                    Case "", "", ""
                        ReportInformation(String.Format("", unitName))
                        volume = New VolumeUnit(DimensionalUnitName.Foot)
                    Case "", "", ""
                        ReportInformation(String.Format("", unitName))
                        volume = New VolumeUnit(DimensionalUnitName.Inch)
                    Case "", "", ""
                        ReportInformation(String.Format("", unitName))
                        volume = New VolumeUnit(DimensionalUnitName.Yard)
                    Case Else
                        volume = New VolumeUnit(DimensionalUnitName.Meter)
                End Select
            Case Else
                volume = Nothing
        End Select
        Return volume
    End Function

    ''' <summary>
    ''' The prefix is ignored. Only one name is recognised, and anything else gives Nothing, which
    ''' SetModelUnits replaces with seconds.
    ''' </summary>
    Private Function ParseTimeUnit(unitName As String, unitPrefix As String) As TimeUnit
        Dim time As TimeUnit
        Select Case unitName.ToUpper()
            Case ""
                time = New TimeUnit(TimeUnitName.Second)
            Case Else
                time = Nothing
        End Select
        Return time
    End Function

    ''' <summary>
    ''' The prefix is ignored. Three names map to Celsius, Kelvin and Fahrenheit, and any other name
    ''' is reported and gives Nothing, which SetModelUnits replaces with kelvin.
    ''' </summary>
    Private Function ParseTemperatureUnit(unitName As String, unitPrefix As String) As TemperatureUnit
        Dim temperature As TemperatureUnit
        Select Case unitName.ToUpper()
            Case ""
                temperature = New TemperatureUnit(TemperatureUnitName.Celsius)
            Case ""
                temperature = New TemperatureUnit(TemperatureUnitName.Kelvin)
            Case ""
                temperature = New TemperatureUnit(TemperatureUnitName.Fahrenheit)
            Case Else
                ReportReaderWarning("" & unitName)
                temperature = Nothing
        End Select
        Return temperature
    End Function

    ''' <summary>
    ''' A recognised name lets the prefix decide. One prefix gives kilowatts, some are reported and
    ''' give Undefined, and no prefix or any other prefix gives watts. An unrecognised name gives
    ''' Nothing, which becomes watts in SetModelUnits.
    ''' </summary>
    Private Function ParsePowerUnit(unitName As String, unitPrefix As String) As PowerUnit
        Dim power As PowerUnit
        Select Case unitName.ToUpper()
            Case ""
                Select Case unitPrefix.ToUpper()
                    Case ""
                        power = New PowerUnit(PowerUnitName.Kilowatt)
                    Case ""
                        ReportReaderWarning("")
                        power = New PowerUnit(PowerUnitName.Undefined)
                    Case ""
                        ReportReaderWarning("")
                        power = New PowerUnit(PowerUnitName.Undefined)
                    Case ""
                        ReportReaderWarning("")
                        power = New PowerUnit(PowerUnitName.Undefined)
                    Case Else
                        power = New PowerUnit(PowerUnitName.Watt)
                End Select
            Case Else
                power = Nothing
        End Select
        Return power
    End Function

    ''' <summary>
    ''' Gives the factor that AddResultValue multiplies into volume values.
    ''' </summary>
    Private Function GetVolumeConversionFactor() As Double
        Dim factor As Double
        ' _volume is never Nothing after SetModelUnits has run. Each unit gives its length in
        ' meters: centimeter 0.01, millimeter 0.001, foot 0.3048, inch 0.0254 and yard 0.9144.
        ' Any other unit gives 0.001. For example, 250 with centimeters becomes 2.5.
        Select Case _volume.UnitName
            Case DimensionalUnitName.Meter
                factor = 1
            Case DimensionalUnitName.Centimeter
                factor = 0.01
            Case DimensionalUnitName.Millimeter
                factor = 0.001
            Case DimensionalUnitName.Foot
                factor = 0.3048
            Case DimensionalUnitName.Inch
                factor = 0.0254
            Case DimensionalUnitName.Yard
                factor = 0.9144
            Case Else
                factor = 0.001
        End Select
        Return factor
    End Function

    ''' <summary>
    ''' Converts a value from the given length unit to the model's length unit. When the library
    ''' cannot convert between them, a warning is reported, False is returned and convertvalue is
    ''' left as it was, so the caller keeps the unconverted value.
    ''' </summary>
    Private Function CheckUnitConversionRequest(model As DataModel.Model, unitToConvertValue As LengthUnit, valuefornonmatchingunit As Double, ByRef convertvalue As Double) As Boolean
        ' If the request for conversion is not available 
        If Belritro.Simplebim.Developer.Core.Application.UnitUtility.CanConvertMeasureValue(unitToConvertValue, model.Units.LengthUnit) = False Then
            ReportReaderWarning("Dimensional Unit Implementation ")
            Return False
        End If
        convertvalue = Belritro.Simplebim.Developer.Core.Application.UnitUtility.ConvertMeasureValue(valuefornonmatchingunit, unitToConvertValue, model.Units.LengthUnit)
        Return True
    End Function

    ''' <summary>
    ''' Writes one property value into a space row, under the column of the property set and
    ''' property, which is made on first use with an identity that SpaceNames keeps. Volumes and
    ''' lengths are converted from the file's units to the model's.
    ''' </summary>
    Private Sub AddResultValue(table As DataModel.Table, row As DataModel.Row, propertySetName As String, propertyName As String, value As Object, typePath As String, model As DataModel.Model)
        ' The column key joins set and property with a dot. For example, set "Results" and
        ' property "Energy" give "Results.Energy".
        Dim key As String = propertySetName & "." & propertyName
        Dim converted As Double
        If Not SpaceNames.ContainsKey(key) Then
            ' The If operator evaluates the Add only when the cube has no identity under the key
            ' yet, so an existing identity is reused and no second one is made.
            SpaceNames.Add(key, If(model.Cube.Identities(key), model.Cube.Identities.Add(key, propertySetName, propertyName, Nothing)))
        End If
        If Not table.Columns.Contains(key) Then
            ' The first value written under a key fixes the column type: a Double gives Decimal,
            ' an Int64 gives Integer, and anything else gives a variation column. Later values of
            ' another type go into that same column.
            table.Columns.Add(SpaceNames(key), If(TypeOf value Is Double, DataModel.Columns.ColumnType.Decimal, If(TypeOf value Is Int64, DataModel.Columns.ColumnType.Integer, DataModel.Columns.ColumnType.VariationColumn)))
        End If
        Select Case UCase(typePath)
            Case "IFCVOLUMEMEASURE"
                value = CDbl(value) * GetVolumeConversionFactor()
            Case "IFCLENGTHMEASURE"
                ' The file's length unit is built from the base unit of _volume. When no
                ' conversion is possible, the value is written unchanged.
                If CheckUnitConversionRequest(model, New LengthUnit(_volume.UnitName), CDbl(value), converted) Then value = converted
        End Select
        row.Cells.Add(key, value)
    End Sub

    ''' <summary>
    ''' Every reader warning in this class goes through here to ReportWarning.
    ''' </summary>
    Private Sub ReportReaderWarning(message As String)
        ReportWarning(String.Format("", message))
    End Sub

End Class
