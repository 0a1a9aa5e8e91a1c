' Reads the example's own model file into the host SDK's stand-in. A key written "@n" is the
' add-on's hidden string number n, taken from the add-on's own look-up, so that the model and the
' add-on agree on it.
Imports System.Globalization
Imports Belritro.Simplebim.Developer.Core.DataCube.DataModel.Columns
Imports Belritro.Simplebim.Developer.Core.DataCube.ReferenceGeometry
Imports Belritro.Simplebim.Developer.Core.Libraries

Friend Module ModelFile

    Friend Function Load(path As String, addon As Reflection.Assembly) As Model
        ' The look-up is the add-on's GetString method, found by reflection. Invoke passes Nothing
        ' as the target, so GetString must be Shared.
        Dim lookup As Reflection.MethodInfo = addon.GetType("Belritro.Simplebim.Editor.Addons.IDAICE.ResourceStrings.StringLookup").GetMethod("GetString")
        ' Text starting with "@" has the rest parsed as an integer and passed to GetString, so
        ' "@12" calls GetString(12). Any other text is returned unchanged.
        Dim key As Func(Of String, String) = Function(text) If(text.StartsWith("@"), CStr(lookup.Invoke(Nothing, {CInt(text.Substring(1))})), text)
        Dim root As XElement = XDocument.Load(path).Root
        Dim model As New Model(root.@name)
        ' Rows indexed by their id attribute so that references can find them. A repeated id makes
        ' Add throw.
        Dim rows As New Dictionary(Of String, Row)
        ' Reference cells are set aside here and written only after every table has been read.
        Dim references As New List(Of Tuple(Of Row, XElement))
        For Each source As XElement In root.<source>
            model.Cube.IdentificationSources.Add(source.@name, New Belritro.Simplebim.Developer.Core.DataCube.Identification.IdentificationSource(source.@name))
        Next
        For Each tableElement As XElement In root.<table>
            Dim table As Table = model.Tables.Add(key(tableElement.@key), key(tableElement.@name))
            If tableElement.@ifc IsNot Nothing Then
                ' An ifc attribute becomes a table classification through its IFC4 inheritance
                ' hierarchy key.
                table.Classifications.Add(DC.Classifications.GetClassificationIdentity(IFC4.Classifications.GetInheritanceHierarchyKey(tableElement.@ifc), model).Key)
            End If
            For Each column As XElement In tableElement.<column>
                table.Columns.Add(key(column.@key), CType([Enum].Parse(GetType(ColumnType), column.@type), ColumnType))
            Next
            For Each rowElement As XElement In tableElement.<row>
                Dim row As Row = table.Rows.Add()
                If rowElement.@id IsNot Nothing Then rows.Add(rowElement.@id, row)
                ' Class names are separated by spaces, and each is resolved through key. A missing
                ' attribute gives no classifications.
                For Each name As String In If(rowElement.@classes, "").Split({" "c}, StringSplitOptions.RemoveEmptyEntries)
                    row.Classifications.Add(DC.Classifications.GetClassificationIdentity(key(name), model).Key)
                Next
                If rowElement.@box IsNot Nothing Then
                    ' The box holds four invariant-culture numbers for x, y, width and height, for
                    ' example "0 0 10 5". Transparency defaults to 1 when absent.
                    Dim box As Single() = rowElement.@box.Split(" "c).Select(Function(n) Single.Parse(n, CultureInfo.InvariantCulture)).ToArray()
                    row.Geometry = New RowGeometry(New RectangleF(box(0), box(1), box(2), box(3)), Double.Parse(If(rowElement.@transparency, "1"), CultureInfo.InvariantCulture))
                End If
                For Each cell As XElement In rowElement.<cell>
                    If cell.@ref IsNot Nothing OrElse cell.@refs IsNot Nothing Then
                        ' Any cell with ref or refs is deferred, whatever other attributes it has.
                        references.Add(Tuple.Create(row, cell))
                    ElseIf cell.@bool IsNot Nothing Then
                        ' The attributes are tested in order bool, number, integer, so a cell
                        ' carrying both bool and number is read as a boolean. A cell with none of
                        ' them is stored as text resolved through key.
                        row.Cells.Add(key(cell.@column), Boolean.Parse(cell.@bool))
                    ElseIf cell.@number IsNot Nothing Then
                        row.Cells.Add(key(cell.@column), Double.Parse(cell.@number, CultureInfo.InvariantCulture))
                    ElseIf cell.@integer IsNot Nothing Then
                        ' Integer values are parsed with the current culture, while number values
                        ' use the invariant culture.
                        row.Cells.Add(key(cell.@column), Integer.Parse(cell.@integer))
                    Else
                        row.Cells.Add(key(cell.@column), key(cell.@text))
                    End If
                Next
            Next
        Next
        ' References are resolved last, so that a row may name a row of a later table.
        For Each reference In references
            Dim cell As XElement = reference.Item2
            ' A ref cell stores a single row. A refs cell stores a list of rows, in the order of
            ' its space-separated ids. An id not in the rows dictionary throws
            ' KeyNotFoundException.
            If cell.@ref IsNot Nothing Then
                reference.Item1.Cells.Add(key(cell.@column), rows(cell.@ref))
            Else
                reference.Item1.Cells.Add(key(cell.@column), cell.@refs.Split(" "c).Select(Function(id) rows(id)).ToList())
            End If
        Next
        Return model
    End Function

End Module
