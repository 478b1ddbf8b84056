Imports System.IO
Imports System.Text

''' <summary>
''' Usage: PageResource source.txt output.res. The text file holds the page's slices, each after a
''' line "@@ offset length"; each slice is padded with spaces to its length and the slices, laid end
''' to end, become resource 101 of type 0xEBB, where ASP.NET's compiled pages keep their markup.
''' </summary>
Module Program
    Function Main(args As String()) As Integer
        Dim text As String = File.ReadAllText(args(0)).Replace(vbCrLf, vbLf)
        Dim data As New StringBuilder()
        For Each part As String In text.Split({"@@ "}, StringSplitOptions.RemoveEmptyEntries)
            Dim headerEnd As Integer = part.IndexOf(vbLf)
            Dim header As String() = part.Substring(0, headerEnd).Split(" "c)
            Dim offset As Integer = Integer.Parse(header(0))
            Dim length As Integer = Integer.Parse(header(1))
            Dim slice As String = part.Substring(headerEnd + 1)
            If slice.EndsWith(vbLf) Then slice = slice.Substring(0, slice.Length - 1)
            If offset <> data.Length OrElse slice.Length > length Then
                Console.Error.WriteLine("{0}: the slice at {1} ({2} chars) does not fit {3}+{4}", args(0), offset, slice.Length, data.Length, length)
                Return 1
            End If
            ' The padding goes before the slice's last line, so a slice that ends inside a script string ends exactly.
            Dim padAt As Integer = slice.LastIndexOf(vbLf)
            If padAt < 0 Then padAt = slice.Length
            data.Append(slice, 0, padAt).Append(" "c, length - slice.Length).Append(slice, padAt, slice.Length - padAt)
        Next
        Dim bytes As Byte() = Encoding.UTF8.GetBytes(data.ToString())
        Using writer As New BinaryWriter(File.Create(args(1)))
            ' A .res file: an empty first entry, then type 0xEBB, name 101 with the bytes.
            For Each entry As Integer() In {New Integer() {0, 0, 0}, New Integer() {bytes.Length, &HEBB, 101}}
                writer.Write(entry(0))
                writer.Write(32)
                writer.Write(&HFFFFUS) : writer.Write(CUShort(entry(1)))
                writer.Write(&HFFFFUS) : writer.Write(CUShort(entry(2)))
                writer.Write(0) : writer.Write(0US) : writer.Write(0US) : writer.Write(0) : writer.Write(0)
            Next
            writer.Write(bytes)
            writer.Write(New Byte((4 - bytes.Length Mod 4) Mod 4 - 1) {})
        End Using
        Return 0
    End Function
End Module
