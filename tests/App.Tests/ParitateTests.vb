' The parity form, driven for real: Show runs its Load, and
' each cell's Validated is raised as Tab would raise it. Each test runs in a fresh folder holding
' the two diagrams, because the form reads them from the current directory.
Public Class ParitateTests
    Implements IDisposable

    Const Writing = "Scrierea unei date pe o fasie de disc si actualizarea paritatii"
    Const Rebuild = "Reconstructia datelor pe o fasie de disc"
    ' Parity cells from the top stripe down; the data cells of stripe s are 5c + 5 - s, c = 0..4.
    ReadOnly Parity() As Integer = {25, 19, 13, 7, 1}
    ReadOnly Home As String = Environment.CurrentDirectory
    ReadOnly Dir As String = Path.Combine(Path.GetTempPath(), Path.GetRandomFileName())
    ReadOnly F As Form

    Public Sub New()
        Directory.CreateDirectory(Dir)
        For Each b In {"paritate.bmp", "reconstructie.bmp"}
            File.Copy(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, b), Path.Combine(Dir, b))
        Next
        Environment.CurrentDirectory = Dir
        F = New RAID.Paritate()
        F.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        F.Dispose()
        Environment.CurrentDirectory = Home
        Directory.Delete(Dir, True)
    End Sub

    Function C(name As String) As Control
        Return F.Controls(name)
    End Function

    Function Cell(n As Integer) As Control
        Return C("TextBox" & n)
    End Function

    ' Types text into a cell and leaves it, as Tab does.
    Sub Enter(n As Integer, text As String)
        Cell(n).Text = text
        GetType(Control).GetMethod("OnValidated", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Cell(n), {EventArgs.Empty})
    End Sub

    Function Stripe(s As Integer) As IEnumerable(Of Integer)
        Return From c In Enumerable.Range(0, 5) Select x = 5 * c + 5 - s Where x <> Parity(s)
    End Function

    ' The diagram shown is the named file (compared by its flat colour).
    Sub Shows(caption As String, bmp As String)
        Assert.Equal(caption, C("Label1").Text)
        Using b As New Bitmap(bmp)
            Assert.Equal(b.GetPixel(0, 0), CType(CType(C("PictureBox1"), PictureBox).Image, Bitmap).GetPixel(0, 0))
        End Using
    End Sub

    <Fact> Sub LoadFillsCellsAndParity()
        Assert.Equal({"20", "27", "14", "9", "2"}, Parity.Select(Function(p) Cell(p).Text))
        Assert.Equal("5", Cell(5).Text)
        Shows(Writing, "paritate.bmp")
        Assert.StartsWith("Daca se schimba", C("Label7").Text)
    End Sub

    <Fact> Sub NumberUpdatesItsStripeParity()
        C("Label1").Text = ""
        Enter(5, "7")
        Assert.Equal("22", Cell(25).Text)
        Shows(Writing, "paritate.bmp")
    End Sub

    <Fact> Sub LettersAreRebuilt()
        Enter(9, "abc")
        Assert.Equal("9", Cell(9).Text)
        Assert.Equal("27", Cell(19).Text)
        Shows(Rebuild, "reconstructie.bmp")
    End Sub

    ' Rule: every data cell's parity update uses its own stripe's parity cell and four data cells.
    <Fact> Sub EveryCellRecomputesOnlyItsStripeParity()
        For s = 0 To 4
            For Each n In Stripe(s)
                Enter(n, CStr(100 + n))
                For t = 0 To 4
                    Assert.Equal(Stripe(t).Aggregate(0, Function(a, x) a Xor CInt(Cell(x).Text)), CInt(Cell(Parity(t)).Text))
                Next
            Next
        Next
    End Sub

    ' Rule: an empty or non-numeric cell on any stripe gets its value back from the others.
    <Fact> Sub EveryCellIsRebuilt()
        For s = 0 To 4
            For Each n In Stripe(s)
                Dim was = Cell(n).Text, p = Cell(Parity(s)).Text
                Enter(n, If(n Mod 2 = 0, "", "x"))
                Assert.Equal(was, Cell(n).Text)
                Assert.Equal(p, Cell(Parity(s)).Text)
            Next
        Next
    End Sub
End Class
