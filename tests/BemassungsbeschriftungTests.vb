''' <summary>
''' Drives Bemassungsbeschriftung against a draft file that Zeichnung writes for each test, then
''' reads back through Bemassungen what each call wrote to the dimensions. Rows of the shipped data
''' file supply the inputs. Stil picks a style row from the first table. Toleranz follows that row's
''' Toleranz column into the second table, so the two arguments always form a matching pair. Each
''' test points the process-wide variable at its file before creating the object, and every
''' connection reads the file afresh.
''' </summary>
Public Class BemassungsbeschriftungTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so the data file is loaded once per test; the
    ''' tests here only read its rows.
    ''' </summary>
    Private ReadOnly ds As DataSet = Daten()

    Private Function Stil(i As Integer) As DataRow
        Return ds.Tables(0).Rows(i)
    End Function

    Private Function Toleranz(i As Integer) As DataRow
        ' The Toleranz column holds a zero-based row index into the tolerance table, which Rows()
        ' uses directly.
        Return ds.Tables(1).Rows(CInt(Stil(i)("Toleranz")))
    End Function

    <Fact>
    Public Sub AktuelleÄndern_ClassDisplayType_AndEachDimensionTakesColumn8()
        Dim strZeichnung As String = Zeichnung("<Dimension Selected=""true"" Value=""1""/><Dimension Selected=""true"" Value=""2""/>")
        ' "Passung": class H7 and type 3.
        Call New Bemassungsbeschriftung().aktuelleändern(Stil(1), Toleranz(1))
        ' Nothing at positions 7 and 8 means the upper and lower tolerance attributes were never
        ' written, while position 9 carries the symbol.
        Assert.All(Bemassungen(strZeichnung), Sub(d) Assert.Equal({"Ø", "", "", "", "", "1", "3", Nothing, Nothing, "H7", "true"}, d))
        ' "Ohne Wert": Leer hides the value (8), then type 0's display type 1 follows on each.
        Call New Bemassungsbeschriftung().aktuelleändern(Stil(4), Toleranz(4))
        Assert.Equal({"1", "1"}, Bemassungen(strZeichnung).Select(Function(d) d(6)))
    End Sub

    <Fact>
    Public Sub AktuelleÄndern_ALineInTheSelectionThrowsAfterTheDimensionsBeforeIt()
        Dim strZeichnung As String = Zeichnung("<Dimension Selected=""true"" Value=""1""/><Line Selected=""true""/><Dimension Selected=""true"" Value=""2""/>")
        ' The selected line comes back as a Line2d, which cannot serve as a dimension, so the call
        ' stops with InvalidCastException at that element.
        Assert.Throws(Of InvalidCastException)(Sub() Call New Bemassungsbeschriftung().aktuelleändern(Stil(0), Toleranz(0)))
        Dim lst As List(Of String()) = Bemassungen(strZeichnung)
        Assert.Equal("Ø", lst(0)(0))
        ' The first dimension was already written before the exception, but the one after the line
        ' kept no prefix.
        Assert.Null(lst(1)(0))
    End Sub

    <Fact>
    Public Sub ÄndernLetzte_WithNoDimensionChangesNothing()
        Dim strZeichnung As String = Zeichnung("<Line Selected=""true""/>")
        Dim strVorher As String = File.ReadAllText(strZeichnung)
        Call New Bemassungsbeschriftung().ÄndernLetzte(Stil(3), Toleranz(3))
        ' Comparing the raw text shows that no dimension attribute or Command element was added.
        Assert.Equal(strVorher, File.ReadAllText(strZeichnung))
    End Sub

    <Fact>
    Public Sub AlleAuflisten_ListsTheValuesInOrder()
        ' Nothing is selected here, yet both values come back in sheet order and the line is
        ' skipped.
        Zeichnung("<Dimension Value=""25""/><Line/><Dimension Value=""40.5""/>")
        Assert.Equal({25.0, 40.5}, New Bemassungsbeschriftung().alleAuflisten().Cast(Of Double)())
        Zeichnung("<Line/>")
        ' A sheet without dimensions gives an empty list, not Nothing, because Assert.Empty would
        ' fail on Nothing.
        Assert.Empty(New Bemassungsbeschriftung().alleAuflisten())
    End Sub

    <Fact>
    Public Sub Count_CountsTheDimensionsOnlyInDetail()
        Zeichnung("<Dimension Value=""1""/><Line/><Dimension Value=""2""/>")
        Assert.Equal(2, New Bemassungsbeschriftung().count())
        Zeichnung("<Dimension Value=""1""/>", "Part")
        ' A non-Detail environment and no running instance both give -1, so the count alone cannot
        ' tell them apart.
        Assert.Equal(-1, New Bemassungsbeschriftung().count())
        KeineInstanz()
        Assert.Equal(-1, New Bemassungsbeschriftung().count())
    End Sub

    <Fact>
    Public Sub SeApplication_StartsTheCommand()
        Dim strZeichnung As String = Zeichnung("")
        Call New Bemassungsbeschriftung().SeApplication(4711)
        ' The command number becomes the text of a Command element appended to the draft's root.
        Assert.Equal("4711", XDocument.Load(strZeichnung).Root.Element("Command").Value)
    End Sub

    <Fact>
    Public Sub IsValueAndReadValue_ReadTheRegistry()
        ' A fresh GUID subkey keeps the values of different runs apart, and the whole test tree is
        ' deleted at the end.
        Dim strKey As String = "Software\SeDimPro2Tests\" & Guid.NewGuid().ToString()
        Microsoft.Win32.Registry.CurrentUser.CreateSubKey(strKey).SetValue("Pfad", "C:\Vorlagen")
        Dim bm As New Bemassungsbeschriftung()
        Assert.True(bm.IsValue(strKey, "Pfad"))
        Assert.Equal("C:\Vorlagen", bm.ReadValue(strKey, "Pfad"))
        Assert.False(bm.IsValue(strKey, "Fehlt"))
        ' A missing value name gives False, and a missing key gives an empty string rather than
        ' Nothing or an exception.
        Assert.Equal("", bm.ReadValue(strKey & "\Fehlt", "Pfad"))
        Microsoft.Win32.Registry.CurrentUser.DeleteSubKeyTree("Software\SeDimPro2Tests")
    End Sub
End Class
