Imports System.IO
Imports System.Text.RegularExpressions
Imports Xunit

Public Class LayerTests
    <Fact>
    Public Sub Dump()
        Dim src As String = "/work/main/src"
        Dim keys As New HashSet(Of String)(Regex.Matches(File.ReadAllText(Path.Combine(src, "MainWindow.xaml")), "Tag=""((?:geom|stat)_\w+)""").Cast(Of Match).Select(Function(m) m.Groups(1).Value))
        Dim asm = GetType(DataClass).Assembly
        Dim sb As New System.Text.StringBuilder
        For Each m As Match In Regex.Matches(File.ReadAllText(Path.Combine(src, "Functions.3.vb")), "Case ""(\w+)"" : .*Objects\.Add\(New (\w+)(\(myDef\.CurrentPlot\))?")
            Dim key = m.Groups(1).Value
            If Not keys.Contains(key) Then Continue For
            Dim p As New DataClass.Plot("p_" & key)
            p.Data = "d" : p.x = "x" : p.y = "y"
            Try
                Dim t = asm.GetType("Norvetix.DataClass+" & m.Groups(2).Value, True)
                Dim o As Object = If(m.Groups(3).Success, Activator.CreateInstance(t, p), Activator.CreateInstance(t))
                p.Objects.Add(o)
                o.parent = p
                sb.AppendLine("#### " & key)
                sb.AppendLine(p.RCode)
            Catch ex As Exception
                sb.AppendLine("#### " & key & " EXC " & ex.ToString().Split(vbLf)(0))
            End Try
        Next
        File.WriteAllText("/tmp/lt_proto/dump.R", sb.ToString())
    End Sub
End Class
