' Previews one definition row as a small bitmap and lets the user pick a tolerance for it. When
' the current cell of dgxfix changes, the matching row of ds.Tables(0) is read, and its Toleranz
' value is followed as a row position into ds.Tables(1). Both rows go to Grafikgenerieren, which
' measures every text part, sizes a bitmap to fit, draws it and appends it to imagearrayList. The
' handler then shows list item 0 as a label image in the panel inside GroupBox1. The tolerance
' grid and its two buttons are always shown and hidden together, and ds must be set before any
' grid event fires.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Public Class frmEinstellungen
    ''' <summary>
    ''' Table 0 holds the definition rows (Präfix, Superfix, Subfix, Subfix2, Suffix, Beschriftung,
    ''' Toleranz, Bemassungstyp_ID), and table 1 holds the tolerance rows (Nominal, Klasse,
    ''' ToleranzPlus, ToleranzMinus).
    ''' </summary>
    Public ds As DataSet 'As System.Data.DataSet
    ''' <summary>
    ''' Holds the bitmap last built by Grafikgenerieren; the same object goes into imagearrayList
    ''' and onto the preview label, so it is not disposed after drawing.
    ''' </summary>
    Dim bm As Bitmap
    ''' <summary>
    ''' Cleared on every current-cell change before one image is added, so the current preview is
    ''' always at index 0.
    ''' </summary>
    Dim imagearrayList As New ArrayList
    Dim intZeilenPosition As Integer
    Private Sub btToleranzendefinieren_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btToleranzendefinieren.Click
        dgToleranzen.Visible = True
        btToluebernehmen.Visible = True
        btTolAbbrechen.Visible = True
    End Sub

    Private Sub btTolAbbrechen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btTolAbbrechen.Click
        dgToleranzen.Visible = False
        btToluebernehmen.Visible = False
        btTolAbbrechen.Visible = False

    End Sub

    Private Sub btToluebernehmen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btToluebernehmen.Click
        Dim zeile As Integer
        ' The selected tolerance grid row is bound to a DataRowView; its underlying row is looked
        ' up in table 1, so picking the third tolerance row stores 2.
        zeile = ds.Tables(1).Rows.IndexOf(CType(dgToleranzen.CurrentRow.DataBoundItem, DataRowView).Row)
        ' The tolerance is stored as the row's position in ds.Tables(1), not as a key, so deleting
        ' tolerance rows changes which tolerance a definition points to.
        dgxfix.CurrentRow.Cells("Toleranz").Value = zeile
        dgToleranzen.Visible = False
        btToluebernehmen.Visible = False
        btTolAbbrechen.Visible = False
    End Sub

    Private Sub dgxfix_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgxfix.CellEnter
        Dim spalte As Integer
        spalte = dgxfix.CurrentCell.ColumnIndex

        ' Only column index 6 enables the picker button, so the tolerance list can be opened only
        ' while that column is current.
        If spalte = 6 Then
            btToleranzendefinieren.Enabled = True
        Else
            btToleranzendefinieren.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only closes the form; whatever was written into ds stays there for the caller.
    ''' </summary>
    Private Sub btSaveClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btSaveClose.Click
        Me.Close()
    End Sub

    Private Sub frmEinstellungen_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
    End Sub

    Sub Grafikgenerieren(ByVal drPrefix As DataRow, ByVal drToleranz As DataRow, ByVal intNummer As Short)
        ' This first bitmap exists only to get a Graphics for measuring; the final bitmap is
        ' created once the total width is known.
        bm = New Bitmap(200, 65)
        Dim g As Graphics = Graphics.FromImage(bm)
        g.Clear(Color.White)
        Dim f As New Font("Arial", 9)
        Dim ftol As New Font("Arial", 7)
        Dim fbeschriftung As New Font("Arial", 7)

        Dim sizePräfix As New SizeF
        Dim sizeSuperfix As New SizeF
        Dim sizeSubfix As New SizeF
        Dim sizeSuffix As New SizeF
        Dim sizeklasse As New SizeF
        Dim sizeToleranz As New SizeF

        'Abstände definieren
        Dim ersteabst As Integer = 5
        Dim zweiteabst, dritteabst, vierteabst As Integer
        Dim Präfixbreite, suberbreite, dritteBreite, vierteBreite, fünfteBreite, sechsteBreite, siebteBreite As Integer

        'Abstand der Grafik nach oben
        Dim hoch As Integer = 0

        'BreitenParameter aus den Daten generieren

        'Preasede
        sizePräfix = g.MeasureString(drPrefix.Item("Präfix").ToString, f)
        ' Assigning the Single width to an Integer rounds it, so 23.6 becomes 24.
        Präfixbreite = sizePräfix.Width


        zweiteabst = 3

        'Superscript und Subscript sollen immer gleiche Zeichen haben ersatz "8" also 1l
        sizeSuperfix = g.MeasureString("8", f)
        suberbreite = Math.Max(CInt(sizeSuperfix.Width), suberbreite)
        sizeSuperfix = g.MeasureString(drPrefix.Item("Superfix").ToString, f)
        suberbreite = Math.Max(CInt(sizeSuperfix.Width), suberbreite)
        sizeSubfix = g.MeasureString(drPrefix.Item("Subfix").ToString, f)
        suberbreite = Math.Max(CInt(sizeSubfix.Width), suberbreite)

        Dim sizeSubfix2 As SizeF
        sizeSubfix2 = g.MeasureString(drPrefix.Item("Subfix2").ToString, f)
        suberbreite = Math.Max(CInt(sizeSubfix2.Width), suberbreite)

        dritteabst = 3
        sizeSuffix = g.MeasureString(drPrefix.Item("Suffix").ToString, f)
        dritteBreite = sizeSuffix.Width

        'Abstand Suffix zu Toleranz
        vierteabst = 3

        ' vierteBreite is 0 on every path, so Nominal does not change the layout.
        If drToleranz.Item("Nominal") = True Then
            vierteBreite = 0
        End If

        If drToleranz.Item("Klasse").ToString <> "" Then
            ' Klasse is measured with the 9-point font because it is drawn with that font.
            sizeklasse = g.MeasureString(drToleranz.Item("Klasse").ToString, f)
            fünfteBreite = sizeklasse.Width
        End If

        ' The four branches cover each combination of empty and non-empty plus and minus values;
        ' the tolerance column takes the width of the one that is set, or the wider of the two.
        If drToleranz.Item("ToleranzPlus").ToString = "" And drToleranz.Item("ToleranzMinus").ToString = "" Then
            sechsteBreite = 0
        End If

        If drToleranz.Item("ToleranzPlus").ToString <> "" And drToleranz.Item("ToleranzMinus").ToString = "" Then
            sizeToleranz = g.MeasureString(drToleranz.Item("ToleranzPlus").ToString, ftol)
            sechsteBreite = sizeToleranz.Width
        End If

        If drToleranz.Item("ToleranzPlus").ToString = "" And drToleranz.Item("ToleranzMinus").ToString <> "" Then
            sizeToleranz = g.MeasureString(drToleranz.Item("ToleranzMinus").ToString, ftol)
            sechsteBreite = sizeToleranz.Width
        End If

        If drToleranz.Item("ToleranzPlus").ToString <> "" And drToleranz.Item("ToleranzMinus").ToString <> "" Then
            Dim sizetoleranzminus As SizeF
            sizeToleranz = g.MeasureString(drToleranz.Item("ToleranzPlus").ToString, ftol)
            sizetoleranzminus = g.MeasureString(drToleranz.Item("ToleranzMinus").ToString, ftol)
            sechsteBreite = Math.Max(sizeToleranz.Width, sizetoleranzminus.Width)
        End If

        Dim sizebeschriftung As SizeF
        sizebeschriftung = g.MeasureString(drPrefix.Item("Beschriftung").ToString, fbeschriftung)
        ' The caption gets a 5 px margin; the bitmap is as wide as the longer of the symbol line
        ' and the caption.
        Dim beschriftungsbreite As Integer = sizebeschriftung.Width + 5


        Dim gesamtbreite As Integer


        'Gesamtbreite der Grafik berechnen
        gesamtbreite = Math.Max(ersteabst + Präfixbreite + zweiteabst + suberbreite + dritteabst + dritteBreite + vierteabst + vierteBreite _
                                + fünfteBreite + sechsteBreite + siebteBreite, beschriftungsbreite)
        g.Dispose()
        bm.Dispose()
        ' The height stays fixed at 65 px, which fits the rows drawn at y 0, 10, 23, 37 and 49.
        bm = New Bitmap(gesamtbreite, 65)
        g = Graphics.FromImage(bm)

        g.Clear(Color.White)
        g.CompositingQuality = CompositingQuality.HighQuality
        g.SmoothingMode = SmoothingMode.HighQuality
        g.TextRenderingHint = TextRenderingHint.ClearTypeGridFit
        g.DrawString(drPrefix.Item("Beschriftung").ToString, fbeschriftung, Brushes.DarkBlue, 0, 0)
        g.DrawString(drPrefix.Item("Präfix").ToString, f, Brushes.Black, ersteabst, hoch + 23)
        ' "8" sits on the main line at y 23; Superfix goes above it at y 10, and Subfix and
        ' Subfix2 go below it at y 37 and 49.
        g.DrawString("8", f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst, hoch + 23)
        g.DrawString(drPrefix.Item("Superfix").ToString, f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst, hoch + 10)
        g.DrawString(drPrefix.Item("Subfix").ToString, f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst, hoch + 37)
        g.DrawString(drPrefix.Item("Subfix2").ToString, f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst, hoch + 49)
        If drToleranz.Item("Klasse").ToString <> "" Then
            g.DrawString(drToleranz.Item("Klasse").ToString, f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst + suberbreite + dritteabst, hoch + 23)
        End If
        If drToleranz.Item("ToleranzPlus").ToString <> "" Or drToleranz.Item("ToleranzMinus").ToString <> "" Then
            ' Plus and minus are stacked at y 15 and 23 in the 7-point font, just after the Klasse
            ' column.
            g.DrawString(drToleranz.Item("ToleranzPlus").ToString, ftol, Brushes.Black, ersteabst + Präfixbreite + zweiteabst + suberbreite + dritteabst + fünfteBreite, hoch + 15)
            g.DrawString(drToleranz.Item("ToleranzMinus").ToString, ftol, Brushes.Black, ersteabst + Präfixbreite + zweiteabst + suberbreite + dritteabst + fünfteBreite, hoch + 23)
        End If

        ' Suffix is drawn last on the line, after the Klasse and tolerance columns.
        g.DrawString(drPrefix.Item("Suffix").ToString, f, Brushes.Black, ersteabst + Präfixbreite + zweiteabst + suberbreite + dritteabst + vierteBreite + fünfteBreite + sechsteBreite + siebteBreite, hoch + 23)


        Dim varBemassung As Integer
        varBemassung = drPrefix.Item("Bemassungstyp_ID")

        ' Value 0 draws no frame, and any value other than 0 or 1 is also left without one.
        Select Case varBemassung
            Case 0

            Case 1
                Dim Xfiligran As Integer = 6
                Dim Yfiligran As Integer = 23
                ' The rectangle is inset 6 px on each side and 23 px top and bottom; for a 71 × 65
                ' bitmap that is x 6, y 23, 59 wide and 19 high.
                Dim filigranRechteck As Rectangle = New Rectangle(Xfiligran, Yfiligran, bm.Width - 2 * Xfiligran, bm.Height - 2 * Yfiligran)
                g.DrawRectangle(Pens.Black, filigranRechteck)
        End Select



        ' The Graphics and fonts are released here, but the bitmap stays alive because the list
        ' and the label still use it.
        imagearrayList.Add(bm)
        g.Dispose()
        f.Dispose()
        ftol.Dispose()
        fbeschriftung.Dispose()

    End Sub

    Private Sub dgxfix_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgxfix.CellContentClick

    End Sub

    Private Sub dgxfix_CellMouseEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles dgxfix.CellMouseEnter

    End Sub

    Private Sub dgxfix_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles dgxfix.CurrentCellChanged
        Dim dr As DataRow
        Dim intzeile As Integer
        Try
            ' If no cell is current, the exception is caught and the preview falls back to row 0.
            intzeile = dgxfix.CurrentCell.RowIndex
            intZeilenPosition = intzeile


        Catch ex As Exception
            intzeile = 0
        End Try


        imagearrayList.Clear()
        Dim intTol As Integer


        Try
            ' If ds is Nothing, this throws, and the empty Catch skips the whole preview.
            ds.HasChanges()
            ' The grid row index is used directly as the table row position, which matches only
            ' while the grid shows rows in table order.
            dr = (ds.Tables(0).Rows.Item(intzeile))
            ' The stored tolerance position is converted implicitly; DBNull or a position outside
            ' table 1 throws, and the preview is skipped.
            intTol = dr.Item("Toleranz")
            Dim drTol As DataRow
            drTol = ds.Tables(1).Rows.Item(intTol)
            Grafikgenerieren(dr, drTol, 0)
            'Image generieren
            Dim pnlBild As Panel
            ' The preview panel must be the first control of GroupBox1; clearing it removes the
            ' previous label before the new one is added.
            pnlBild = CType(GroupBox1.Controls(0), Panel)
            pnlBild.Controls.Clear()
            Dim bild As Image

            bild = CType(imagearrayList(0), Image)
            Dim lb_1 As New Label
            lb_1.Width = bild.Width
            lb_1.Dock = DockStyle.Left
            ' With AutoSize off, the label keeps the bitmap's width and docks to the left edge of
            ' the panel.
            lb_1.AutoSize = False
            lb_1.Image = bild
            lb_1.BorderStyle = BorderStyle.Fixed3D
            pnlBild.Controls.Add(lb_1)
        Catch ex As Exception
        End Try


    End Sub

    Private Sub frmEinstellungen_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing


    End Sub
End Class
