' Stand-in for the AutoCAD API (not AutoCAD): drawings (.dwg/.dwt) saved and read in the stand-in's own plain text format.
Imports System.Globalization
Imports System.Text
Imports Autodesk.AutoCAD.Colors
Imports Autodesk.AutoCAD.Geometry
Imports Autodesk.AutoCAD.Runtime

Namespace Autodesk.AutoCAD.DatabaseServices
    Partial Public Class Database
        Friend Const FileMagic As String = "STANDIN-DRAWING 1"
        Private Shared ReadOnly Inv As CultureInfo = CultureInfo.InvariantCulture

        ''' <summary>
        ''' The version argument is ignored, and the drawing is written in this stub's own
        ''' line-based text format. AutoCAD writes a binary DWG of the requested version.
        ''' </summary>
        Public Sub SaveAs(fileName As String, version As DwgVersion)
            WriteFile(fileName)
        End Sub
        ''' <summary>
        ''' The bBakAndRename, version and security arguments are all ignored in this stub. AutoCAD
        ''' applies the security parameters and writes a binary DWG of the given version.
        ''' </summary>
        Public Sub SaveAs(fileName As String, bBakAndRename As Boolean, version As DwgVersion, security As SecurityParameters)
            WriteFile(fileName)
        End Sub
        ''' <summary>
        ''' The mode, allowCPConversion and password arguments are ignored in this stub, and only
        ''' files whose first line is FileMagic can be read.
        ''' </summary>
        Public Sub ReadDwgFile(fileName As String, mode As IO.FileShare, allowCPConversion As Boolean, password As String)
            ReadFile(fileName)
        End Sub

        Private Sub WriteFile(fileName As String)
            Dim sb As New StringBuilder()
            sb.AppendLine(FileMagic)
            For Each kv In Header
                sb.Append("HEADER ").Append(kv.Key).Append("="c).AppendLine(Enc(kv.Value))
            Next
            For Each o In Objects.Values.OrderBy(Function(x) x.H)
                If o.ErasedFlag Then Continue For
                sb.Append("OBJECT ").Append(o.GetType().Name).Append(" "c).AppendLine(o.H.ToString("X"))
                For Each f In DBObject.StateFields(o.GetType())
                    Dim v = f.GetValue(o)
                    If f.Name = "ErasedFlag" OrElse v Is Nothing Then Continue For
                    If TypeOf v Is IList AndAlso Not TypeOf v Is String Then
                        Dim l = DirectCast(v, IList)
                        sb.Append("  ").Append(f.Name).Append("=L:").AppendLine(l.Count.ToString(Inv))
                        For Each x In l : sb.Append("    - ").AppendLine(Enc(x)) : Next
                    Else
                        sb.Append("  ").Append(f.Name).Append("="c).AppendLine(Enc(v))
                    End If
                Next
            Next
            Dim dir = IO.Path.GetDirectoryName(IO.Path.GetFullPath(fileName.Replace("\"c, IO.Path.DirectorySeparatorChar)))
            If Not IO.Directory.Exists(dir) Then IO.Directory.CreateDirectory(dir)
            IO.File.WriteAllText(fileName, sb.ToString(), New UTF8Encoding(False))
        End Sub

        Private Sub ReadFile(fileName As String)
            If Not IO.File.Exists(fileName) Then Throw New Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound: " & fileName)
            Dim lines = IO.File.ReadAllLines(fileName, Encoding.UTF8)
            ' A real binary DWG or DWT fails here with eBadDwgHeader, because the stub reads only
            ' the text that WriteFile produces. AutoCAD reads genuine drawing files.
            If lines.Length = 0 OrElse lines(0).Trim().TrimStart(ChrW(&HFEFF)) <> FileMagic Then Throw New Runtime.Exception(ErrorStatus.FilerError, "eBadDwgHeader: " & fileName)
            Objects.Clear()
            Dim asm = GetType(Database).Assembly
            Dim byHandle As New Dictionary(Of Long, DBObject)
            For Each ln In lines
                If ln.StartsWith("OBJECT ") Then
                    Dim parts = ln.Split(" "c)
                    Dim t = asm.GetType("Autodesk.AutoCAD.DatabaseServices." & parts(1), True)
                    Dim o = DirectCast(Global.System.Runtime.Serialization.FormatterServices.GetUninitializedObject(t), DBObject)
                    Dim fresh = DirectCast(Activator.CreateInstance(t, True), DBObject)
                    o.RestoreState(fresh.CaptureState())
                    o.H = Long.Parse(parts(2), NumberStyles.HexNumber)
                    o.Db = Me : o.Mode = OpenMode.ForRead
                    byHandle(o.H) = o
                End If
            Next
            Dim cur As DBObject = Nothing, i = 1
            While i < lines.Length
                Dim ln = lines(i) : i += 1
                If ln.StartsWith("HEADER ") Then
                    Dim eq = ln.IndexOf("="c)
                    Header(ln.Substring(7, eq - 7)) = Dec(ln.Substring(eq + 1), byHandle)
                ElseIf ln.StartsWith("OBJECT ") Then
                    cur = byHandle(Long.Parse(ln.Split(" "c)(2), NumberStyles.HexNumber))
                ElseIf ln.StartsWith("  ") AndAlso cur IsNot Nothing AndAlso Not ln.StartsWith("    - ") Then
                    Dim eq = ln.IndexOf("="c)
                    Dim name = ln.Substring(2, eq - 2), val = ln.Substring(eq + 1)
                    Dim f = DBObject.StateFields(cur.GetType()).FirstOrDefault(Function(x) x.Name = name)
                    If f Is Nothing Then Continue While
                    If val.StartsWith("L:") Then
                        Dim n = Integer.Parse(val.Substring(2), Inv)
                        Dim items = Enumerable.Range(0, n).Select(Function(k) Dec(lines(i + k).Substring(6), byHandle)).ToList()
                        i += n
                        If f.FieldType.IsArray Then
                            Dim arr = Array.CreateInstance(f.FieldType.GetElementType(), n)
                            For k = 0 To n - 1 : arr.SetValue(Conv(items(k), f.FieldType.GetElementType()), k) : Next
                            f.SetValue(cur, arr)
                        Else
                            Dim l = DirectCast(Activator.CreateInstance(f.FieldType), IList)
                            Dim et = f.FieldType.GetGenericArguments()(0)
                            For Each x In items
                                If et Is GetType(ObjectId) AndAlso DirectCast(x, ObjectId).IsNull Then Continue For
                                l.Add(Conv(x, et))
                            Next
                            f.SetValue(cur, l)
                        End If
                    Else
                        f.SetValue(cur, Conv(Dec(val, byHandle), f.FieldType))
                    End If
                End If
            End While
            For Each o In byHandle.Values : Objects(o.H) = o : Next
            NextHandle = If(byHandle.Count = 0, 1, byHandle.Keys.Max() + 1)
            Dim roots = byHandle.Values.Where(Function(o) o.Owner.IsNull).ToList()
            BtId = RootId(Of BlockTable)(roots) : LaId = RootId(Of LayerTable)(roots) : LtId = RootId(Of LinetypeTable)(roots)
            TsId = RootId(Of TextStyleTable)(roots) : RaId = RootId(Of RegAppTable)(roots) : DsId = RootId(Of DimStyleTable)(roots)
            VpId = RootId(Of ViewportTable)(roots) : VwId = RootId(Of ViewTable)(roots) : UcsId = RootId(Of UcsTable)(roots)
            NodId = RootId(Of DBDictionary)(roots)
        End Sub
        Private Shared Function RootId(Of T As DBObject)(roots As List(Of DBObject)) As ObjectId
            Dim o = roots.OfType(Of T)().FirstOrDefault()
            Return If(o Is Nothing, ObjectId.Null, o.ObjectId)
        End Function

        Private Shared Function Num(d As Double) As String
            Return d.ToString("R", Inv)
        End Function
        Private Shared Function Nums(s As String) As Double()
            Return s.Split(","c).Select(Function(x) Double.Parse(x, Inv)).ToArray()
        End Function
        Friend Shared Function Enc(v As Object) As String
            Select Case True
                Case v Is Nothing : Return "N"
                Case TypeOf v Is String
                    Return "S:" & DirectCast(v, String).Replace("\", "\\").Replace(vbCr, "\r").Replace(vbLf, "\n")
                Case TypeOf v Is Double : Return "D:" & Num(CDbl(v))
                Case TypeOf v Is Boolean : Return "B:" & CStr(v)
                Case TypeOf v Is [Enum] : Return "E:" & Convert.ToInt64(v).ToString(Inv)
                Case TypeOf v Is Short : Return "I16:" & CShort(v).ToString(Inv)
                Case TypeOf v Is Integer : Return "I:" & CInt(v).ToString(Inv)
                Case TypeOf v Is Long : Return "I64:" & CLng(v).ToString(Inv)
                Case TypeOf v Is Byte : Return "U8:" & CByte(v).ToString(Inv)
                Case TypeOf v Is Point3d
                    Dim p = DirectCast(v, Point3d) : Return "P3:" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z)
                Case TypeOf v Is Point2d
                    Dim p = DirectCast(v, Point2d) : Return "P2:" & Num(p.X) & "," & Num(p.Y)
                Case TypeOf v Is Vector3d
                    Dim p = DirectCast(v, Vector3d) : Return "V3:" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z)
                Case TypeOf v Is Scale3d
                    Dim p = DirectCast(v, Scale3d) : Return "S3:" & Num(p.X) & "," & Num(p.Y) & "," & Num(p.Z)
                Case TypeOf v Is ObjectId : Return "ID:" & DirectCast(v, ObjectId).Handle.ToString()
                Case TypeOf v Is Handle : Return "H:" & DirectCast(v, Handle).ToString()
                Case TypeOf v Is Color
                    Dim c = DirectCast(v, Color)
                    Return "C:" & CInt(c.ColorMethod) & "," & c.ColorIndex & "," & c.Red & "," & c.Green & "," & c.Blue
                Case TypeOf v Is TypedValue
                    Dim t = DirectCast(v, TypedValue) : Return "T:" & t.TypeCode & ":" & Enc(t.Value)
                Case Else : Return "S:" & Convert.ToString(v, Inv)
            End Select
        End Function
        Friend Shared Function Dec(s As String, byHandle As Dictionary(Of Long, DBObject)) As Object
            If s = "N" Then Return Nothing
            Dim c = s.IndexOf(":"c), tag = s.Substring(0, c), v = s.Substring(c + 1)
            Select Case tag
                Case "S"
                    Dim sb As New StringBuilder(), k = 0
                    While k < v.Length
                        If v(k) = "\"c AndAlso k + 1 < v.Length Then
                            k += 1
                            sb.Append(If(v(k) = "n"c, vbLf, If(v(k) = "r"c, vbCr, v(k).ToString())))
                        Else
                            sb.Append(v(k))
                        End If
                        k += 1
                    End While
                    Return sb.ToString()
                Case "D" : Return Double.Parse(v, Inv)
                Case "B" : Return Boolean.Parse(v)
                Case "E", "I64" : Return Long.Parse(v, Inv)
                Case "I16" : Return Short.Parse(v, Inv)
                Case "I" : Return Integer.Parse(v, Inv)
                Case "U8" : Return Byte.Parse(v, Inv)
                Case "P3" : Dim n = Nums(v) : Return New Point3d(n(0), n(1), n(2))
                Case "P2" : Dim n = Nums(v) : Return New Point2d(n(0), n(1))
                Case "V3" : Dim n = Nums(v) : Return New Vector3d(n(0), n(1), n(2))
                Case "S3" : Dim n = Nums(v) : Return New Scale3d(n(0), n(1), n(2))
                Case "H" : Return New Handle(Long.Parse(v, NumberStyles.HexNumber))
                Case "ID"
                    Dim o As DBObject = Nothing
                    If byHandle.TryGetValue(Long.Parse(v, NumberStyles.HexNumber), o) Then Return New ObjectId(o)
                    Return ObjectId.Null
                Case "C"
                    Dim p = v.Split(","c).Select(Function(x) Integer.Parse(x, Inv)).ToArray()
                    If CType(p(0), ColorMethod) = ColorMethod.ByColor Then Return Color.FromRgb(CByte(p(2)), CByte(p(3)), CByte(p(4)))
                    Return Color.FromColorIndex(CType(p(0), ColorMethod), CShort(p(1)))
                Case "T"
                    Dim c2 = v.IndexOf(":"c)
                    Return New TypedValue(Integer.Parse(v.Substring(0, c2), Inv), Dec(v.Substring(c2 + 1), byHandle))
            End Select
            Return v
        End Function
        Private Shared Function Conv(v As Object, t As Type) As Object
            If v Is Nothing OrElse t.IsInstanceOfType(v) Then Return v
            If t.IsEnum Then Return [Enum].ToObject(t, v)
            If TypeOf v Is IConvertible AndAlso GetType(IConvertible).IsAssignableFrom(t) Then Return Convert.ChangeType(v, t, Inv)
            Return v
        End Function
    End Class
End Namespace
