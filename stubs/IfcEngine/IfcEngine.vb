' Stand-in for the IFC engine and its native library: reads an ISO 10303-21 (STEP) file into memory
' and answers the calls of the results reader through Int64 handles and text pointers.

''' <summary>
''' Type codes: 1 ADB value, 2 aggregate, 5 enumeration, 6 instance, 7 integer, 9 real, 10 string
''' (ANSI text), 11 string (UTF-16 text). Handles are never 0; text pointers live until the model
''' closes.
''' </summary>
Public Class IfcEngine

    ''' <summary>
    ''' Attribute names by entity, in the order the file writes the attributes. The reader asks for
    ''' no attribute by a name that isn't blank, so none is defined.
    ''' </summary>
    Private Shared ReadOnly Schema As New Dictionary(Of String, String())(StringComparer.OrdinalIgnoreCase)
    Private Shared ReadOnly Models As New Dictionary(Of Int64, Model)
    Private Shared LastModel As Int64

    Private Class Instance
        Public Entity As String
        Public Args As New List(Of Object)
    End Class

    ''' <summary>An enumeration value, kept with its dots (".NOTDEFINED.").</summary>
    Private Class Enumeration
        Public Text As String
    End Class

    ''' <summary>A typed value such as IFCREAL(1.5); with no Name it is a plain value's ADB.</summary>
    Private Class Typed
        Public Name As String
        Public Value As Object
    End Class

    Private Class Model
        Public Id As Int64
        Public ReadOnly Instances As New Dictionary(Of Int64, Instance)
        Public ReadOnly Objects As New List(Of Object)
        Public ReadOnly HandleOf As New Dictionary(Of Object, Int64)
        Public ReadOnly Pointers As New List(Of IntPtr)
        Private Source As String
        Private Pos As Integer

        Public Function Handle(o As Object) As Int64
            Dim h As Int64
            If Not HandleOf.TryGetValue(o, h) Then
                Objects.Add(o)
                h = (Id << 32) Or Objects.Count
                HandleOf.Add(o, h)
            End If
            Return h
        End Function

        Public Function Pointer(s As String, unicode As Boolean) As Int64
            Dim p As IntPtr = If(unicode, Marshal.StringToHGlobalUni(s), Marshal.StringToHGlobalAnsi(s))
            Pointers.Add(p)
            Return p.ToInt64()
        End Function

        ''' <summary>
        ''' Reads every record: [#id=]KEYWORD[(values)]; only the #id records are kept.
        ''' </summary>
        Public Sub Parse(stepText As String)
            Source = stepText
            Pos = 0
            While Peek() <> ChrW(0)
                Dim inst As Instance = Nothing
                If Source(Pos) = "#"c Then
                    Pos += 1
                    inst = InstanceById(Long.Parse(Token()))
                    Peek()
                    Pos += 1 ' =
                End If
                Dim name As String = Token()
                Dim args As List(Of Object) = If(Peek() = "("c, ReadValue(), New List(Of Object))
                If inst IsNot Nothing Then
                    inst.Entity = name
                    inst.Args = args
                End If
                Peek()
                Pos += 1 ' ;
            End While
        End Sub

        Private Function InstanceById(id As Int64) As Instance
            Dim inst As Instance = Nothing
            If Not Instances.TryGetValue(id, inst) Then
                inst = New Instance
                Instances.Add(id, inst)
                Handle(inst)
            End If
            Return inst
        End Function

        ''' <summary>Skips blanks and comments; answers the next character, or ChrW(0) at the end.</summary>
        Private Function Peek() As Char
            Do
                While Pos < Source.Length AndAlso Char.IsWhiteSpace(Source(Pos))
                    Pos += 1
                End While
                If String.CompareOrdinal(Source, Pos, "/*", 0, 2) <> 0 Then Exit Do
                Dim e As Integer = Source.IndexOf("*/", Pos + 2, StringComparison.Ordinal)
                Pos = If(e < 0, Source.Length, e + 2)
            Loop
            Return If(Pos < Source.Length, Source(Pos), ChrW(0))
        End Function

        ''' <summary>Reads letters, digits and the characters of keywords and numbers.</summary>
        Private Function Token() As String
            Dim start As Integer = Pos
            While Pos < Source.Length AndAlso (Char.IsLetterOrDigit(Source(Pos)) OrElse "_-+.".IndexOf(Source(Pos)) >= 0)
                Pos += 1
            End While
            Return Source.Substring(start, Pos - start)
        End Function

        Private Function ReadValue() As Object
            Dim c As Char = Peek()
            Select Case c
                Case "$"c, "*"c
                    Pos += 1
                    Return Nothing
                Case "'"c
                    Dim s As New System.Text.StringBuilder
                    Pos += 1
                    Do
                        If Source(Pos) = "'"c Then
                            Pos += 1
                            If Pos >= Source.Length OrElse Source(Pos) <> "'"c Then Exit Do
                        End If
                        s.Append(Source(Pos))
                        Pos += 1
                    Loop
                    Return s.ToString()
                Case "."c
                    Dim e As Integer = Source.IndexOf("."c, Pos + 1)
                    Dim value As New Enumeration With {.Text = Source.Substring(Pos, e + 1 - Pos)}
                    Pos = e + 1
                    Return value
                Case "#"c
                    Pos += 1
                    Return InstanceById(Long.Parse(Token()))
                Case "("c
                    Dim list As New List(Of Object)
                    Pos += 1
                    While Peek() <> ")"c
                        list.Add(ReadValue())
                        If Peek() = ","c Then Pos += 1
                    End While
                    Pos += 1
                    Return list
            End Select
            Dim word As String = Token()
            If Char.IsLetter(c) Then
                Return New Typed With {.Name = word, .Value = DirectCast(ReadValue(), List(Of Object))(0)}
            ElseIf word.Contains(".") Then
                Return Double.Parse(word, CultureInfo.InvariantCulture)
            End If
            Return Long.Parse(word, CultureInfo.InvariantCulture)
        End Function
    End Class

    ''' <summary>
    ''' Opens a STEP file; fileName points to its UTF-16 path. The schema name is not read: the
    ''' stand-in knows one schema. Answers 0 for a file that isn't there or isn't STEP.
    ''' </summary>
    Public Shared Function sdaiOpenModelBNUnicode(repository As Int32, fileName As Int64, schemaName As Int64) As Int64
        Dim path As String = Marshal.PtrToStringUni(New IntPtr(fileName))
        If Not File.Exists(path) Then Return 0
        Dim stepText As String = File.ReadAllText(path)
        If Not stepText.TrimStart().StartsWith("ISO-10303-21;", StringComparison.Ordinal) Then Return 0
        LastModel += 1
        Dim m As New Model With {.Id = LastModel}
        Try
            m.Parse(stepText)
        Catch ex As Exception When TypeOf ex Is IndexOutOfRangeException OrElse TypeOf ex Is ArgumentException OrElse TypeOf ex Is FormatException
            Return 0
        End Try
        Models.Add(m.Id, m)
        Return m.Id
    End Function

    ''' <summary>Drops the model's handles and frees the text it handed out.</summary>
    Public Shared Sub sdaiCloseModel(model As Int64)
        Dim m As Model = Nothing
        If Not Models.TryGetValue(model, m) Then Return
        For Each p As IntPtr In m.Pointers
            Marshal.FreeHGlobal(p)
        Next
        Models.Remove(model)
    End Sub

    ''' <summary>An aggregate of the instances whose entity is entityName (any case), in #id order.</summary>
    Public Shared Function sdaiGetEntityExtentBN(model As Int64, entityName As String) As Int64
        Dim m As Model = Nothing
        If Not Models.TryGetValue(model, m) Then Return 0
        Return m.Handle(m.Instances.Where(Function(i) String.Equals(i.Value.Entity, entityName, StringComparison.OrdinalIgnoreCase)).OrderBy(Function(i) i.Key).Select(Function(i) CObj(i.Value)).ToList())
    End Function

    ''' <summary>The number of members of an aggregate; 0 for anything else.</summary>
    Public Shared Function sdaiGetMemberCount(aggregate As Int64) As Int64
        Dim list = TryCast(Find(aggregate, Nothing), List(Of Object))
        Return If(list Is Nothing, 0, list.Count)
    End Function

    ''' <summary>The member at index, as valueType; answers 1 if given, else 0 with element 0.</summary>
    Public Shared Function engiGetAggrElement(aggregate As Int64, index As Int64, valueType As Int32, ByRef element As Int64) As Int64
        Dim m As Model = Nothing
        Dim list = TryCast(Find(aggregate, m), List(Of Object))
        Return Give(If(list IsNot Nothing AndAlso index >= 0 AndAlso index < list.Count, Convert(m, list(CInt(index)), valueType), Nothing), element)
    End Function

    ''' <summary>
    ''' The attribute named attributeName in the instance's entity definition, as valueType. Answers
    ''' 1 if given, else 0 with value 0 (a name the entity lacks, an unset value, another type).
    ''' </summary>
    Public Shared Function sdaiGetAttrBN(instance As Int64, attributeName As String, valueType As Int32, ByRef value As Int64) As Int64
        Dim m As Model = Nothing
        Dim inst = TryCast(Find(instance, m), Instance)
        Dim names As String() = Nothing
        Dim i As Integer = If(inst?.Entity IsNot Nothing AndAlso Schema.TryGetValue(inst.Entity, names), Array.IndexOf(names, attributeName), -1)
        Return Give(If(i >= 0 AndAlso i < inst.Args.Count, Convert(m, inst.Args(i), valueType), Nothing), value)
    End Function

    ''' <summary>A pointer to the instance's entity name (ANSI) as the file writes it; 0 for no instance.</summary>
    Public Shared Function engiGetInstanceClassInfo(instance As Int64) As Int64
        Dim m As Model = Nothing
        Dim inst = TryCast(Find(instance, m), Instance)
        Return If(inst Is Nothing OrElse inst.Entity Is Nothing, 0, m.Pointer(inst.Entity, False))
    End Function

    ''' <summary>A pointer to the type name (ANSI) of a typed ADB value; 0 for an untyped one. options is not read.</summary>
    Public Shared Function sdaiGetADBTypePath(adb As Int64, options As Int32) As Int64
        Dim m As Model = Nothing
        Dim t = TryCast(Find(adb, m), Typed)
        Return If(t Is Nothing OrElse t.Name Is Nothing, 0, m.Pointer(t.Name, False))
    End Function

    ''' <summary>The type code of the value an ADB holds (2, 5, 6, 7, 9 or 10); 0 for none.</summary>
    Public Shared Function sdaiGetADBType(adb As Int64) As Int64
        Dim t = TryCast(Find(adb, Nothing), Typed)
        Return If(t Is Nothing, 0, Kind(t.Value))
    End Function

    ''' <summary>The ADB's value as valueType; answers 1 if given, else 0 with value 0.</summary>
    Public Shared Function sdaiGetADBValue(adb As Int64, valueType As Int32, ByRef value As Int64) As Int64
        Return Give(ADBValue(adb, valueType), value)
    End Function

    ''' <summary>The ADB's real value (valueType 9); answers 1 if given, else 0 with value 0.</summary>
    Public Shared Function sdaiGetADBValue(adb As Int64, valueType As Int32, ByRef value As Double) As Int64
        Dim answer As Object = ADBValue(adb, valueType)
        value = answer
        Return If(answer Is Nothing, 0, 1)
    End Function

    Private Shared Function ADBValue(adb As Int64, valueType As Int32) As Object
        Dim m As Model = Nothing
        Dim t = TryCast(Find(adb, m), Typed)
        Return If(t Is Nothing, Nothing, Convert(m, t.Value, valueType))
    End Function

    Private Shared Function Give(answer As Object, ByRef value As Int64) As Int64
        value = answer
        Return If(answer Is Nothing, 0, 1)
    End Function

    ''' <summary>The object behind a handle, and its model; Nothing for an unknown handle.</summary>
    Private Shared Function Find(handle As Int64, ByRef m As Model) As Object
        Dim index As Int64 = (handle And &HFFFFFFFFL) - 1
        If Not Models.TryGetValue(handle >> 32, m) OrElse index < 0 OrElse index >= m.Objects.Count Then Return Nothing
        Return m.Objects(CInt(index))
    End Function

    Private Shared Function Kind(value As Object) As Int32
        Select Case True
            Case TypeOf value Is List(Of Object) : Return 2
            Case TypeOf value Is Enumeration : Return 5
            Case TypeOf value Is Instance : Return 6
            Case TypeOf value Is Long : Return 7
            Case TypeOf value Is Double : Return 9
            Case TypeOf value Is String : Return 10
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' A value as valueType: a handle (1, 2, 6), a number (7, 9) or a text pointer (5; 10 and 11
    ''' for strings and enumerations); Nothing when it is unset or of another type.
    ''' </summary>
    Private Shared Function Convert(m As Model, value As Object, valueType As Int32) As Object
        Dim k As Int32 = Kind(value)
        Select Case valueType
            Case 1
                If value IsNot Nothing Then Return m.Handle(If(TryCast(value, Typed), New Typed With {.Value = value}))
            Case 2, 6
                If k = valueType Then Return m.Handle(value)
            Case 7, 9
                If k = valueType Then Return value
            Case 5, 10, 11
                If k = 5 OrElse (k = 10 AndAlso valueType <> 5) Then Return m.Pointer(If(TryCast(value, String), DirectCast(value, Enumeration).Text), valueType <> 10)
        End Select
        Return Nothing
    End Function

End Class
