''' <summary>
''' Exercises the toolbar form SplashScreen1 and its settings dialog through the helpers. Toolbar
''' shows the form, Alle collects its labels and buttons, Klicken runs a style label's click, and
''' InEinstellungen drives the modal dialog from a timer. Bemassungen reads back what reached the
''' draft file. Tests that need no draft call KeineInstanz first, so polling finds no instance.
''' Label counts and images follow the rows of the shipped data file, which the expected numbers
''' depend on.
''' </summary>
Public Class ToolbarTests

    <Fact>
    Public Sub Start_ShowsOneCaptionedImagePerStyleAndTheTwoButtons()
        KeineInstanz()
        Using f As SplashScreen1 = Toolbar()
            Dim lblStile As List(Of Label) = Alle(Of Label)(f)
            ' Each style row gets one label, and Alle also searches nested containers, so labels
            ' inside group boxes count too.
            Assert.Equal(Daten().Tables(0).Rows.Count, lblStile.Count)
            For Each lbl As Label In lblStile
                ' The caption is drawn in dark blue along the image's top.
                Dim bm As Bitmap = CType(lbl.Image, Bitmap)
                ' Only the first ten pixel rows are scanned, with i walking them row by row as x =
                ' i Mod width and y = i \ width; any pixel whose blue exceeds its red by more than
                ' 60 counts as caption.
                Assert.Contains(Enumerable.Range(0, bm.Width * 10), Function(i) bm.GetPixel(i Mod bm.Width, i \ bm.Width).B > bm.GetPixel(i Mod bm.Width, i \ bm.Width).R + 60)
            Next
            Dim btns As List(Of Button) = Alle(Of Button)(f)
            ' The first button opens the settings and the second exits, and the later tests find
            ' them by these positions.
            Assert.Equal({0, 1}, btns.Select(Function(b) b.ImageIndex))
            Assert.All(btns, Sub(b) Assert.NotNull(b.Image))
        End Using
    End Sub

    ''' <summary>
    ''' In these cases the toolbar is topmost only when dimensions are selected; a selected line
    ''' turns the count into -1, and no selection or no instance gives 0.
    ''' </summary>
    <Theory>
    <InlineData("<Dimension Selected=""true"" Value=""1""/><Line/><Dimension Selected=""true"" Value=""2""/>", 2, True)>
    <InlineData("<Dimension Selected=""true"" Value=""1""/><Line Selected=""true""/>", -1, False)>
    <InlineData("<Dimension Value=""1""/>", 0, False)>
    <InlineData(Nothing, 0, False)>
    Public Sub Poll_CountsTheSelectedDimensions(strElemente As String, intAnzahl As Integer, bolOben As Boolean)
        ' Nothing stands for no running instance.
        If strElemente Is Nothing Then KeineInstanz() Else Zeichnung(strElemente)
        Using f As SplashScreen1 = Toolbar()
            ' The form's timer updates the caption, so Warten pumps messages for up to five
            ' seconds until the text matches.
            Warten(Function() f.GroupBox1.Text = "Anzahl selektierte Bemassungen: " & intAnzahl)
            Assert.Equal(bolOben, f.TopMost)
        End Using
    End Sub

    <Fact>
    Public Sub Click_AppliesTheStyleToEachSelectedDimension()
        ' The middle dimension is not selected and must come through untouched.
        Dim strZeichnung As String = Zeichnung("<Dimension Selected=""true"" Value=""1""/><Dimension Value=""2""/><Dimension Selected=""true"" Value=""3""/>")
        Using f As SplashScreen1 = Toolbar()
            Klicken(f, 2) ' "Bohrbild +/-": plus/minus tolerance, type 2
            Dim lst As List(Of String()) = Bemassungen(strZeichnung)
            For Each i As Integer In {0, 2}
                ' Positions follow Bemassungen's order: prefix, superfix, subfix, subfix2, suffix,
                ' alignment, display type, upper, lower, symbol and auto-suppress.
                Assert.Equal({"", "4x", "tief 5", "durch", "", "1", "2", "+0,1", "-0,1", Nothing, "true"}, lst(i))
            Next
            ' Every attribute of the unselected dimension is still absent.
            Assert.All(lst(1), Sub(s) Assert.Null(s))
        End Using
    End Sub

    <Fact>
    Public Sub ClickWhileAktivVermassen_ChangesOnlyTheLastDimension()
        Dim strZeichnung As String = Zeichnung("<Dimension Selected=""true"" Value=""1""/><Dimension Value=""2""/>")
        Using f As SplashScreen1 = Toolbar()
            ' With bolAktivVermassen set, the click goes to the sheet's last dimension and ignores
            ' the selection, so the selected first one stays unchanged.
            f.bolAktivVermassen = True
            Klicken(f, 3) ' "Theoretisch genau": nominal and framed, so display type 5
            Dim lst As List(Of String()) = Bemassungen(strZeichnung)
            Assert.All(lst(0), Sub(s) Assert.Null(s))
            Assert.Equal({"", "", "", "", "", "0", "5", Nothing, Nothing, Nothing, "true"}, lst(1))
        End Using
    End Sub

    <Fact>
    Public Sub Settings_OpenWithTheTypeComboAndTheKeyColumnsHidden()
        KeineInstanz()
        Using f As SplashScreen1 = Toolbar()
            InEinstellungen(f, Sub(dlg)
                                   ' The polling timer is off while the dialog is open, and the
                                   ' rebuild test checks that it runs again after closing.
                                   Assert.False(f.Timer1.Enabled)
                                   Dim cols = dlg.dgxfix.Columns.Cast(Of DataGridViewColumn)().ToList()
                                   ' The first nine columns are bound to the style table in this
                                   ' order.
                                   Assert.Equal({"Beschriftung", "Präfix", "Superfix", "Subfix", "Subfix2", "Suffix", "Toleranz", "ID", "Bemassungstyp_ID"},
                                                cols.Take(9).Select(Function(c) c.DataPropertyName))
                                   ' The two ID columns are hidden, and a tenth combo column shows
                                   ' the type's Name from the third table in place of
                                   ' Bemassungstyp_ID.
                                   Assert.Equal({True, True, True, True, True, True, True, False, False, True}, cols.Select(Function(c) c.Visible))
                                   Dim cbo As DataGridViewComboBoxColumn = CType(cols(9), DataGridViewComboBoxColumn)
                                   Assert.Equal("Bemassungstyp_ID", cbo.DataPropertyName)
                                   Assert.Same(dlg.ds.Tables(2), cbo.DataSource)
                                   Assert.Equal("Name", cbo.DisplayMember)
                                   ' The tolerance picker and its two buttons start hidden.
                                   Assert.False(dlg.dgToleranzen.Visible Or dlg.btToluebernehmen.Visible Or dlg.btTolAbbrechen.Visible)
                               End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_PreviewDrawsTheCurrentRowAndFallsBackToTheFirst()
        KeineInstanz()
        Using f As SplashScreen1 = Toolbar()
            InEinstellungen(f, Sub(dlg)
                                   ' Panel1's first control is the preview label, and the lambda
                                   ' reads its image again after each change of the current cell.
                                   Dim vorschau = Function() CType(CType(dlg.Panel1.Controls(0), Label).Image, Bitmap)
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(0).Cells(0)
                                   ' Row 0's width is the baseline for the fallback check.
                                   Dim intBreite0 As Integer = vorschau().Width
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(3).Cells(0)
                                   ' "Theoretisch genau" is framed: its bottom edge runs at y 42.
                                   Assert.Equal(Color.Black.ToArgb(), vorschau().GetPixel(vorschau().Width \ 2, 42).ToArgb())
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(2).Cells(0)
                                   ' Row 2 gives a different width than row 0, which shows that
                                   ' the preview follows the current row.
                                   Assert.NotEqual(intBreite0, vorschau().Width)
                                   dlg.dgxfix.CurrentCell = Nothing
                                   ' With no current cell the preview falls back to row 0: it has
                                   ' the same width and no frame edge at y 42.
                                   Assert.Equal(intBreite0, vorschau().Width)
                                   Assert.Equal(Color.White.ToArgb(), vorschau().GetPixel(vorschau().Width \ 2, 42).ToArgb())
                               End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_AssignATolerance()
        KeineInstanz()
        Using f As SplashScreen1 = Toolbar()
            InEinstellungen(f, Sub(dlg)
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(0).Cells("Suffix")
                                   ' The define button is disabled in the Suffix column and
                                   ' enabled in the Toleranz column.
                                   Assert.False(dlg.btToleranzendefinieren.Enabled)
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(0).Cells("Toleranz")
                                   Assert.True(dlg.btToleranzendefinieren.Enabled)
                                   dlg.btToleranzendefinieren.PerformClick()
                                   Assert.True(dlg.dgToleranzen.Visible And dlg.btToluebernehmen.Visible And dlg.btTolAbbrechen.Visible)
                                   dlg.dgToleranzen.CurrentCell = dlg.dgToleranzen.Rows(2).Cells(0)
                                   dlg.btTolAbbrechen.PerformClick()
                                   Assert.False(dlg.dgToleranzen.Visible Or dlg.btToluebernehmen.Visible Or dlg.btTolAbbrechen.Visible)
                                   ' Cancelling hides the picker and keeps the old value 0, even
                                   ' though row 2 was current.
                                   Assert.Equal(0, CInt(dlg.dgxfix.Rows(0).Cells("Toleranz").Value))
                                   dlg.btToleranzendefinieren.PerformClick()
                                   dlg.dgToleranzen.CurrentCell = dlg.dgToleranzen.Rows(2).Cells(0)
                                   dlg.btToluebernehmen.PerformClick()
                                   Assert.False(dlg.dgToleranzen.Visible)
                                   ' Accepting stores the chosen row's index, 2, and hides the
                                   ' picker.
                                   Assert.Equal(2, CInt(dlg.dgxfix.Rows(0).Cells("Toleranz").Value))
                                   ' Sorted by a header click, the grid's first row is the table's last.
                                   dlg.btToleranzendefinieren.PerformClick()
                                   dlg.dgToleranzen.Sort(dlg.dgToleranzen.Columns("Leer"), ComponentModel.ListSortDirection.Descending)
                                   dlg.dgToleranzen.CurrentCell = dlg.dgToleranzen.Rows(0).Cells(0)
                                   dlg.btToluebernehmen.PerformClick()
                                   ' The result is 3 rather than 0, which shows that the value
                                   ' comes from the row bound to the grid row, not from the grid
                                   ' position.
                                   Assert.Equal(3, CInt(dlg.dgxfix.Rows(0).Cells("Toleranz").Value))
                               End Sub)
        End Using
    End Sub

    <Fact>
    Public Sub Settings_CloseRebuildsTheToolbarFromTheEditedData()
        KeineInstanz()
        Using f As SplashScreen1 = Toolbar()
            Dim intStile As Integer = Alle(Of Label)(f).Count
            InEinstellungen(f, Sub(dlg)
                                   ' New rows with the data file's defaults, the style on the new tolerance: class H7
                                   ' and an upper limit alone.
                                   Dim drTol As DataRow = dlg.ds.Tables(1).NewRow()
                                   ' The remaining columns keep the data file's defaults.
                                   drTol("Klasse") = "H7"
                                   drTol("ToleranzPlus") = "+0,025"
                                   dlg.ds.Tables(1).Rows.Add(drTol)
                                   Dim dr As DataRow = dlg.ds.Tables(0).NewRow()
                                   ' Toleranz stores a row index, so the tolerance just added has
                                   ' the index Rows.Count - 1.
                                   dr("Toleranz") = dlg.ds.Tables(1).Rows.Count - 1
                                   dlg.ds.Tables(0).Rows.Add(dr)
                                   ' The new style appears as the grid row after the existing
                                   ' ones, at index intStile.
                                   dlg.dgxfix.CurrentCell = dlg.dgxfix.Rows(intStile).Cells(0)
                                   GrenzeNachKlasse(CType(CType(dlg.Panel1.Controls(0), Label).Image, Bitmap))
                               End Sub)
            ' Closing rebuilds the toolbar with one more label, tagged with the new row's index,
            ' and draws it as the preview did.
            Assert.Equal(intStile + 1, Alle(Of Label)(f).Count)
            GrenzeNachKlasse(CType(Alle(Of Label)(f).First(Function(l) CInt(l.Tag) = intStile).Image, Bitmap))
            Assert.True(f.Timer1.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub Exit_SavesTheDataAndThePositionAndCloses()
        KeineInstanz()
        ' The private folder passed to Toolbar receives the saved data file instead of the folder
        ' next to the test assembly.
        Dim strOrdner As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Directory.CreateDirectory(strOrdner)
        Daten().WriteXml(Path.Combine(strOrdner, "SeDimPro.xml"), XmlWriteMode.WriteSchema)
        Dim f As SplashScreen1 = Toolbar(strOrdner)
        ' The location is set just before exit, so the saved start position can be compared.
        f.Location = New Point(123, 45)
        InEinstellungen(f, Sub(dlg) dlg.dgxfix.Rows(0).Cells("Beschriftung").Value = "Geändert")
        ' The second button saves the data and the position, then closes the form.
        Alle(Of Button)(f)(1).PerformClick()
        Assert.True(f.IsDisposed)
        Assert.Equal(New Point(123, 45), My.MySettings.Default.Startposition)
        Dim ds As New DataSet()
        ds.ReadXml(Path.Combine(strOrdner, "SeDimPro.xml"), XmlReadMode.ReadSchema)
        Assert.Equal("Geändert", ds.Tables(0).Rows(0)("Beschriftung"))
        ' Bemassungstyp_ID must still be an Integer column after saving, since the inline schema
        ' written by WriteSchema restores its type on reading.
        Assert.Equal(GetType(Integer), ds.Tables(0).Columns("Bemassungstyp_ID").DataType)
    End Sub
End Class
