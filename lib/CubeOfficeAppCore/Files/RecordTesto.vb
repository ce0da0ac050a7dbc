Imports System.Globalization
Imports System.Reflection
Imports System.Xml.Serialization

Namespace CubeOfficeAppCore

    ''' <summary>
    ''' The job file's generic records: one line per object, Chr(1)-separated "field=value" pairs after a tag.
    ''' The tag is the path of list or object fields from the section's root ("@" the root itself,
    ''' "Surveys.TPSStations" a station of the last survey read). Public fields only; XmlIgnore fields,
    ''' bitmaps and Object fields are left out. Numbers are written in the invariant culture.
    ''' </summary>
    Friend Module RecordTesto

        ''' <summary>
        ''' Separates the tag and the name=value pairs of a record; Escape turns any Chr(1) inside a
        ''' string into \1, so a string value can never split a record.
        ''' </summary>
        Friend ReadOnly Sep As String = Chr(1)
        Private ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        Friend Function Escape(s As String) As String
            If s Is Nothing Then Return ""
            ' The backslash is doubled first, so the backslashes added by the later replacements
            ' are not doubled again; with CR and LF escaped, each object stays on one line.
            ' Example: "a|b;c" becomes "a\pb\sc", and Nothing becomes an empty string.
            Return s.Replace("\", "\\").Replace(Chr(1), "\1").Replace(vbCr, "\r").Replace(vbLf, "\n").Replace("|", "\p").Replace(";", "\s")
        End Function

        Friend Function Unescape(s As String) As String
            Dim sb As New Text.StringBuilder
            Dim i = 0
            While i < s.Length
                ' A backslash with a following character is an escape; a lone backslash at the
                ' very end is kept as it is.
                If s(i) = "\"c AndAlso i + 1 < s.Length Then
                    i += 1
                    Select Case s(i)
                        Case "1"c : sb.Append(Chr(1))
                        Case "r"c : sb.Append(vbCr)
                        Case "n"c : sb.Append(vbLf)
                        Case "p"c : sb.Append("|"c)
                        Case "s"c : sb.Append(";"c)
                        ' Any other escaped character stands for itself, so "\\" gives back the
                        ' single backslash Escape doubled.
                        Case Else : sb.Append(s(i))
                    End Select
                Else
                    sb.Append(s(i))
                End If
                i += 1
            End While
            Return sb.ToString()
        End Function

        ''' <summary>
        ''' The "R" format gives text that parses back to the same Double, and the invariant culture
        ''' always writes "." as the decimal mark, whatever the machine's culture.
        ''' </summary>
        Friend Function Num(v As Double) As String
            Return v.ToString("R", Inv)
        End Function

        Friend Function LeggiNum(s As String) As Double
            Dim d As Double
            If Double.TryParse(s, NumberStyles.Float, Inv, d) Then Return d
            ' When the invariant parse fails, Val reads the number the text starts with, giving 0
            ' when it starts with none; for example "1,5" fails the parse and Val reads 1.
            Return Val(s)
        End Function

        Private Function IsLista(t As Type) As Boolean
            ' Only List(Of T) counts here; other collection types are neither list values nor
            ' object lists.
            Return t.IsGenericType AndAlso t.GetGenericTypeDefinition() Is GetType(List(Of ))
        End Function

        Private Function IsScalare(t As Type) As Boolean
            ' Color is a structure and is listed explicitly, because the field test below would
            ' not accept it.
            If t.IsPrimitive OrElse t.IsEnum OrElse t Is GetType(String) OrElse t Is GetType(Decimal) OrElse t Is GetType(Date) OrElse t Is GetType(Color) Then Return True
            If Nullable.GetUnderlyingType(t) IsNot Nothing Then Return IsScalare(Nullable.GetUnderlyingType(t))
            ' Other structures count as scalars only when every public instance field is primitive
            ' or an enum; they are written as one ";"-joined value.
            If t.IsValueType Then Return t.GetFields(BindingFlags.Public Or BindingFlags.Instance).All(Function(f) f.FieldType.IsPrimitive OrElse f.FieldType.IsEnum)
            Return False
        End Function

        ''' <summary>Value types, strings, arrays and lists of them: one value of a pair.</summary>
        Private Function IsValore(t As Type) As Boolean
            If IsScalare(t) Then Return True
            ' Only one-dimensional arrays of scalars are values; object arrays are never written.
            If t.IsArray AndAlso t.GetArrayRank() = 1 Then Return IsScalare(t.GetElementType())
            If IsLista(t) Then Return IsScalare(t.GetGenericArguments()(0))
            Return False
        End Function

        Private Function Saltato(f As FieldInfo) As Boolean
            ' Read-only and constant fields cannot be set back on reading; Object, Image and
            ' Delegate fields have no text form here.
            Return f.IsInitOnly OrElse f.IsLiteral OrElse f.GetCustomAttributes(GetType(XmlIgnoreAttribute), True).Length > 0 OrElse
                f.FieldType Is GetType(Object) OrElse GetType(Image).IsAssignableFrom(f.FieldType) OrElse GetType([Delegate]).IsAssignableFrom(f.FieldType)
        End Function

        Private Function Campi(t As Type) As IEnumerable(Of FieldInfo)
            Return t.GetFields(BindingFlags.Public Or BindingFlags.Instance).Where(Function(f) Not Saltato(f))
        End Function

        ''' <summary>Read-write properties that hold a value (e.g. a point's Pos); Sel is left out.</summary>
        Private Function Proprieta(t As Type) As IEnumerable(Of PropertyInfo)
            ' GetSetMethod() without arguments returns only a public setter, so properties whose
            ' setter is private are left out even though CanWrite is true.
            Return t.GetProperties(BindingFlags.Public Or BindingFlags.Instance).Where(Function(p) p.CanRead AndAlso p.CanWrite AndAlso
                p.GetIndexParameters().Length = 0 AndAlso p.Name <> "Sel" AndAlso IsValore(p.PropertyType) AndAlso p.GetSetMethod() IsNot Nothing)
        End Function

        Private Function ScalareToString(v As Object) As String
            If v Is Nothing Then Return ""
            Dim t = v.GetType()
            If t Is GetType(String) Then Return Escape(CStr(v))
            ' Enums are stored as their numeric value, so renaming a member does not break old
            ' files, but renumbering one does.
            If t.IsEnum Then Return Convert.ToInt64(v).ToString(Inv)
            If t Is GetType(Date) Then Return CDate(v).ToString("o", Inv)
            If t Is GetType(Color) Then Return CType(v, Color).ToArgb().ToString(Inv)
            If t Is GetType(Double) Then Return Num(CDbl(v))
            If t Is GetType(Single) Then Return CSng(v).ToString("R", Inv)
            If t.IsPrimitive OrElse t Is GetType(Decimal) Then Return Convert.ToString(v, Inv)
            ' Structure fields go in GetFields order, and StringToScalare reads them back by
            ' position in that same order.
            Return String.Join(";", t.GetFields(BindingFlags.Public Or BindingFlags.Instance).Select(Function(f) ScalareToString(f.GetValue(v))))
        End Function

        Private Function StringToScalare(s As String, t As Type) As Object
            Dim u = Nullable.GetUnderlyingType(t)
            If u IsNot Nothing Then
                ' For a Nullable type, an empty string stands for Nothing; ScalareToString writes
                ' "" for a null value.
                If s = "" Then Return Nothing
                t = u
            End If
            If t Is GetType(String) Then Return Unescape(s)
            If t.IsEnum Then Return [Enum].ToObject(t, CLng(LeggiNum(s)))
            If t Is GetType(Date) Then Return Date.Parse(s, Inv, DateTimeStyles.RoundtripKind)
            If t Is GetType(Color) Then Return Color.FromArgb(CInt(LeggiNum(s)))
            ' Only the exact text "True" gives True; "False", "1" or an empty string give False.
            If t Is GetType(Boolean) Then Return s = "True"
            If t Is GetType(Char) Then Return If(s = "", Chr(0), s(0))
            ' Integer types go through a Double, so "3" is parsed as 3.0 and then converted to the
            ' field's own type.
            If t.IsPrimitive OrElse t Is GetType(Decimal) Then Return Convert.ChangeType(LeggiNum(s), t, Inv)
            ' A ValueType variable keeps the one box (an Object variable would be copied on each call).
            Dim o As ValueType = CType(Activator.CreateInstance(t), ValueType)
            ' Missing parts leave those fields at their default value, and extra parts are
            ' ignored.
            Dim parti = s.Split(";"c)
            Dim k = 0
            For Each f In t.GetFields(BindingFlags.Public Or BindingFlags.Instance)
                If k < parti.Length Then f.SetValue(o, StringToScalare(parti(k), f.FieldType))
                k += 1
            Next
            Return o
        End Function

        Private Function ValoreToString(v As Object, t As Type) As String
            If v Is Nothing Then Return ""
            If IsScalare(t) Then Return ScalareToString(v)
            Dim voci As New List(Of String)
            For Each e In CType(v, IEnumerable)
                voci.Add(ScalareToString(e))
            Next
            ' The "#" prefix tells an empty list ("#") from Nothing (""). Example: a Double array
            ' {1.5, 2} becomes "#1.5|2"; strings in it are escaped, so a "|" inside an item
            ' becomes \p and does not split it.
            Return "#" & String.Join("|", voci)
        End Function

        Private Function StringToValore(s As String, t As Type) As Object
            If IsScalare(t) Then Return StringToScalare(s, t)
            If s = "" Then Return Nothing
            ' When only "#" is given, the result is an empty array or list.
            Dim voci = If(s.Length > 1, s.Substring(1).Split("|"c), New String() {})
            If t.IsArray Then
                Dim a = Array.CreateInstance(t.GetElementType(), voci.Length)
                For i = 0 To voci.Length - 1
                    a.SetValue(StringToScalare(voci(i), t.GetElementType()), i)
                Next
                Return a
            End If
            ' A list is built through its public constructor, and each item is added to it.
            Dim l = CType(Activator.CreateInstance(t), IList)
            For Each v In voci
                l.Add(StringToScalare(v, t.GetGenericArguments()(0)))
            Next
            Return l
        End Function

        ''' <summary>Writes o and, below it, its object fields and the items of its object lists.</summary>
        Friend Sub ScriviOggetto(w As IO.TextWriter, tag As String, o As Object, Optional dichiarato As Type = Nothing)
            Dim t = o.GetType()
            Dim sb As New Text.StringBuilder(tag)
            ' The runtime type is written only when it differs from the declared type, so
            ' LettoreOggetti can create the derived class and not the declared one.
            If dichiarato IsNot Nothing AndAlso dichiarato IsNot t Then sb.Append(Sep).Append("@type=").Append(t.FullName).Append(", ").Append(t.Assembly.GetName().Name)
            Dim figli As New List(Of FieldInfo)
            For Each f In Campi(t)
                If IsValore(f.FieldType) Then
                    sb.Append(Sep).Append(f.Name).Append("="c).Append(ValoreToString(f.GetValue(o), f.FieldType))
                ElseIf Not f.FieldType.IsValueType Then
                    figli.Add(f)
                End If
            Next
            For Each p In Proprieta(t)
                sb.Append(Sep).Append(p.Name).Append("="c).Append(ValoreToString(p.GetValue(o, Nothing), p.PropertyType))
            Next
            w.WriteLine(sb.ToString())
            ' Child tags leave out "@", so the root's Surveys items get the tag "Surveys", and a
            ' survey's TPSStations items get "Surveys.TPSStations".
            Dim base = If(tag = "@", "", tag & ".")
            ' Children are written depth first, right after their parent's line, which is the
            ' order LettoreOggetti needs to attach each child to its parent.
            For Each f In figli
                Dim v = f.GetValue(o)
                If v Is Nothing Then Continue For
                If IsLista(f.FieldType) Then
                    Dim et = f.FieldType.GetGenericArguments()(0)
                    ' List(Of Object) items have no declared type to create on reading, so they
                    ' are not written.
                    If et Is GetType(Object) Then Continue For
                    For Each e In CType(v, IEnumerable)
                        If e IsNot Nothing Then ScriviOggetto(w, base & f.Name, e, et)
                    Next
                ElseIf Not f.FieldType.IsArray Then
                    ScriviOggetto(w, base & f.Name, v, f.FieldType)
                End If
            Next
        End Sub

        ''' <summary>Reads back what ScriviOggetto wrote: records in file order, root is the section's object.</summary>
        Friend Class LettoreOggetti
            ''' <summary>
            ''' Maps each tag to the last object read with that tag; a child's parent is the entry
            ''' for its tag minus the last segment.
            ''' </summary>
            Private ReadOnly Correnti As New Dictionary(Of String, Object)

            Public Sub New(root As Object)
                Correnti("@") = root
            End Sub

            Public Function Leggi(campiRiga As String()) As Object
                Dim tag = campiRiga(0)
                Dim o As Object
                If tag = "@" Then
                    o = Correnti("@")
                Else
                    Dim p = tag.LastIndexOf("."c)
                    ' A tag with no dot is a field of the root. The parent tag must already have
                    ' been read, or the dictionary lookup throws.
                    Dim padre = If(p < 0, Correnti("@"), Correnti(tag.Substring(0, p)))
                    Dim f = padre.GetType().GetField(tag.Substring(p + 1))
                    Dim tipo = If(IsLista(f.FieldType), f.FieldType.GetGenericArguments()(0), f.FieldType)
                    ' The @type pair is always the first pair when present, because ScriviOggetto
                    ' writes it right after the tag.
                    If campiRiga.Length > 1 AndAlso campiRiga(1).StartsWith("@type=") Then tipo = Type.GetType(campiRiga(1).Substring(6), True)
                    ' True allows a non-public parameterless constructor.
                    o = Activator.CreateInstance(tipo, True)
                    If IsLista(f.FieldType) Then
                        ' The parent's list must already exist, which means its constructor has to
                        ' create it, because it is read here and never created.
                        CType(f.GetValue(padre), IList).Add(o)
                    Else
                        f.SetValue(padre, o)
                    End If
                End If
                ' The @type pair passes through here too; no field or property has that name, so
                ' it is skipped.
                ApplicaCampi(o, campiRiga, 1)
                ' Replaces any earlier object with the same tag, so the next child records attach
                ' to this one.
                Correnti(tag) = o
                Return o
            End Function
        End Class

        ''' <summary>Sets the fields named in pairs campiRiga(da...) on o; unknown names are skipped.</summary>
        Friend Sub ApplicaCampi(o As Object, campiRiga As String(), da As Integer)
            Dim t = o.GetType()
            For i = da To campiRiga.Length - 1
                Dim c = campiRiga(i)
                Dim k = c.IndexOf("="c)
                ' A pair with no "=", or with an empty name, is ignored; the value starts after
                ' the first "=" and can contain more of them.
                If k <= 0 Then Continue For
                Dim nome = c.Substring(0, k)
                Dim f = t.GetField(nome)
                If f Is Nothing Then
                    ' A name that is not a public field is tried as one of the properties
                    ' ScriviOggetto writes.
                    Dim p = Proprieta(t).FirstOrDefault(Function(x) x.Name = nome)
                    If p IsNot Nothing Then p.SetValue(o, StringToValore(c.Substring(k + 1), p.PropertyType), Nothing)
                    Continue For
                End If
                ' The same filters as on writing apply, so a file cannot set read-only, ignored or
                ' object-typed fields.
                If Saltato(f) OrElse Not IsValore(f.FieldType) Then Continue For
                f.SetValue(o, StringToValore(c.Substring(k + 1), f.FieldType))
            Next
        End Sub

    End Module

End Namespace
