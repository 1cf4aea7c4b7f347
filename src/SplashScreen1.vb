' Shows a strip of clickable preview images, one per row of the first table in SeDimPro.xml next
' to the executable, plus a settings button and an exit button. Load reads the XML,
' Grafikgenerieren draws each preview into imagearrayList, and the panel is laid out with each
' label tagged by its row index. Clicking a label passes that row and its tolerance row to BmDim.
' Einstellungen edits the same DataSet in a dialog, then redraws and rebuilds the strip. Timer1
' polls BmDim for a selection count and moves the window forward or back.
Imports System.Drawing.Drawing2D
Imports System.IO
Public NotInheritable Class SplashScreen1

    ''' <summary>
    ''' Folder of the running assembly; SeDimPro.xml is read from it on Load and written to it on
    ''' exit.
    ''' </summary>
    Public strAppPath As String = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location)
    Private bm As Bitmap
    ''' <summary>
    ''' Holds one Bitmap per row of Tables(0), in row order, so the label Tag X and the image at
    ''' position X always describe the same row.
    ''' </summary>
    Private imagearrayList As New ArrayList()
    Private DataSetSeDimPro As New DataSet()

    ''' <summary>
    ''' Whether the window currently has a title bar; MouseDown flips it, and it starts False.
    ''' </summary>
    Private bolTitelleiste As Boolean = False
    Private BmDim As New Bemassungsbeschriftung

    ''' <summary>
    ''' When True, Timer1 keeps the window on top without polling, and label clicks go to
    ''' ÄndernLetzte instead of aktuelleändern.
    ''' </summary>
    Public bolAktivVermassen As Boolean = False
    ''' <summary>
    ''' Together with bolAktivVermassen this decides whether Einstellungen pauses and resumes
    ''' Timer1.
    ''' </summary>
    Public bolAktivWarten As Boolean = True
    Public bolPassivesWarten As Boolean = False
    Private intAnzahlSelektierte As Integer


    Private Sub SplashScreen1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Tables(0) holds one row per preview; its "Toleranz" value is used as a row position in
        ' Tables(1), not as a key, so it must lie between 0 and the Tables(1) row count minus 1.
        DataSetSeDimPro.ReadXml(strAppPath & "\SeDimPro.xml", XmlReadMode.ReadSchema)
        Dim I As Integer
        For I = 0 To DataSetSeDimPro.Tables(0).Rows.Count - 1
            Dim drPrefix As DataRow = DataSetSeDimPro.Tables(0).Rows(I)
            Dim intTolid As Integer = drPrefix("Toleranz")
            Dim drToleranz As DataRow = DataSetSeDimPro.Tables(1).Rows(intTolid)

            Grafikgenerieren(drPrefix, drToleranz, I)
        Next
        ' Einstellungen repeats the layout from here on, so any change must be made in both
        ' places.
        GroupBox1.Controls.Clear()
        Dim tlpO As New TableLayoutPanel
        Me.Height = 124
        GroupBox1.Height = 114
        ' Rows minus 1 plus 3 gives one column per image plus two more; the button panel takes the
        ' column after the last image.
        tlpO.ColumnCount = DataSetSeDimPro.Tables(0).Rows.Count - 1 + 3
        tlpO.RowCount = 1
        tlpO.Height = 95
        tlpO.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
        tlpO.Dock = DockStyle.Bottom
        Dim X As Integer
        Dim intBreite As Integer

        For X = 0 To DataSetSeDimPro.Tables(0).Rows.Count - 1
            Dim Label1 As New Label()
            Dim img As Image = imagearrayList(X)
            Label1.Width = img.Width
            ' Form width is the sum of each image width plus 5, plus 36 for each of the two
            ' buttons; images 89, 100 and 120 wide give 94 + 105 + 125 + 72 = 396.
            intBreite = intBreite + img.Width + 5
            Label1.Height = img.Height + 15
            Label1.Dock = DockStyle.Bottom
            ' Dimensionändern reads this index back to find the row again.
            Label1.Tag = X
            Label1.AutoSize = False
            Label1.Image = img
            Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            AddHandler Label1.Click, AddressOf Dimensionändern
            AddHandler Label1.MouseEnter, AddressOf HintergrundBlau
            AddHandler Label1.MouseLeave, AddressOf HintergrundControl
            tlpO.Controls.Add(Label1)
        Next
        Dim tlpKnöpfe As New TableLayoutPanel
        tlpKnöpfe.ColumnCount = 1
        tlpKnöpfe.RowCount = 2
        tlpKnöpfe.Height = 80
        tlpKnöpfe.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
        tlpKnöpfe.Dock = DockStyle.Bottom

        Dim btnEinstellungen As New System.Windows.Forms.Button
        AddHandler btnEinstellungen.Click, AddressOf Einstellungen
        btnEinstellungen.Dock = DockStyle.Left
        btnEinstellungen.Width = 36
        intBreite = intBreite + btnEinstellungen.Width
        btnEinstellungen.Height = 36
        ToolTip1.SetToolTip(btnEinstellungen, "Einstellungen")
        btnEinstellungen.ImageList = ImageList1
        btnEinstellungen.ImageIndex = 0

        btnEinstellungen.FlatStyle = FlatStyle.Standard
        tlpKnöpfe.Controls.Add(btnEinstellungen)

        Dim btnEnde As New System.Windows.Forms.Button
        AddHandler btnEnde.Click, AddressOf Ende
        btnEnde.Dock = DockStyle.Left
        btnEnde.Width = 36
        intBreite = intBreite + btnEnde.Width
        btnEnde.Height = 36
        ToolTip1.SetToolTip(btnEnde, "Beenden")
        btnEnde.ImageAlign = ContentAlignment.MiddleCenter
        btnEnde.ImageList = ImageList1
        btnEnde.ImageIndex = 1
        btnEnde.FlatStyle = FlatStyle.Standard
        tlpKnöpfe.Controls.Add(btnEnde)
        tlpO.Controls.Add(tlpKnöpfe)

        GroupBox1.Controls.Add(tlpO)
        Me.Width = intBreite
    End Sub
    Sub HintergrundBlau(sender As Object, e As EventArgs)
        CType(sender, Label).BackColor = Color.SteelBlue
    End Sub
    Sub HintergrundControl(sender As Object, e As EventArgs)
        ' Restores the group box colour rather than a fixed one, so the hover highlight undoes
        ' cleanly.
        CType(sender, Label).BackColor = GroupBox1.BackColor
    End Sub

    Sub Ende(sender As Object, e As EventArgs)
        ' AcceptChanges before WriteXml, so the file holds only current values, with no
        ' pending-change state; the schema is written too so that Load can read it back with
        ' ReadSchema.
        DataSetSeDimPro.AcceptChanges()
        DataSetSeDimPro.WriteXml(strAppPath & "\SeDimPro.xml", XmlWriteMode.WriteSchema)
        My.Settings.Startposition = Me.Location
        My.Settings.Fenstergroesse = Me.Size
        My.Settings.Save()
        Me.Close()
    End Sub
    ''' <summary>
    ''' Hides columns by position; an index at or beyond the column count throws.
    ''' </summary>
    Sub DatagridviewColumnsHide(dgv As DataGridView, intColIDs() As Integer)
        For Each intColID As Integer In intColIDs
            dgv.Columns(intColID).Visible = False
        Next
    End Sub
    Sub Einstellungen(sender As Object, e As EventArgs)
        ' The timer is paused while the modal dialog is open and restarted at the end under the
        ' same condition.
        If bolAktivWarten Or bolAktivVermassen Then
            Timer1.Stop()
        End If

        Dim F As New frmEinstellungen
        ' The dialog works on this same DataSet, so its edits are what the redraw below uses.
        F.ds = Me.DataSetSeDimPro
        ' Under Mono a grid without a handle makes its bound columns again when the handle comes,
        ' in front of the combo column added below; with the handle made first they stay in place.
        Dim hGrid As IntPtr = F.dgxfix.Handle
        F.dgxfix.DataSource = F.ds.Tables(0)

        ' Adds a drop-down column that stores the "ID" of a Tables(2) row in "Bemassungstyp_ID"
        ' and shows that row's "Name".
        Dim cboBeschriftungsart As New DataGridViewComboBoxColumn()
        cboBeschriftungsart.DataPropertyName = "Bemassungstyp_ID"
        cboBeschriftungsart.HeaderText = "Bemassungstyp neue ID"
        cboBeschriftungsart.DataSource = F.ds.Tables(2)
        cboBeschriftungsart.ValueMember = "ID"
        cboBeschriftungsart.DisplayMember = "Name"
        F.dgxfix.Columns.Add(cboBeschriftungsart)

        ' Positions 7 and 8 count the bound columns only, since the combo column is appended after
        ' them.
        DatagridviewColumnsHide(F.dgxfix, New Integer() {7, 8})

        F.dgToleranzen.DataSource = F.ds.Tables(1)
        F.ShowDialog(Me)
        Me.DataSetSeDimPro = F.ds
        F.Dispose()
        DataSetSeDimPro.AcceptChanges()
        ' Previews are redrawn from scratch, so edited prefixes or tolerances show at once.
        imagearrayList.Clear()
        Dim I As Integer
        For I = 0 To DataSetSeDimPro.Tables(0).Rows.Count - 1
            Dim drPrefix As DataRow = DataSetSeDimPro.Tables(0).Rows(I)
            Dim intTolid As Integer = drPrefix("Toleranz")
            Dim drToleranz As DataRow = DataSetSeDimPro.Tables(1).Rows(intTolid)
            Grafikgenerieren(drPrefix, drToleranz, I)
        Next
        ' Clear only detaches controls; the old panel and its labels are disposed first.
        GroupBox1.Controls(0).Dispose()
        GroupBox1.Controls.Clear()
        Dim tlpO As New TableLayoutPanel
        Me.Height = 124
        GroupBox1.Height = 114
        tlpO.ColumnCount = DataSetSeDimPro.Tables(0).Rows.Count - 1 + 3
        tlpO.RowCount = 1
        tlpO.Height = 95
        tlpO.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
        tlpO.Dock = DockStyle.Bottom
        Dim X As Integer
        Dim intBreite As Integer

        For X = 0 To DataSetSeDimPro.Tables(0).Rows.Count - 1
            Dim Label1 As New Label()
            Dim img As Image = imagearrayList(X)
            Label1.Width = img.Width
            intBreite = intBreite + img.Width + 5
            Label1.Height = img.Height + 15
            Label1.Dock = DockStyle.Bottom
            Label1.Tag = X
            Label1.AutoSize = False
            Label1.Image = img
            Label1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
            AddHandler Label1.Click, AddressOf Dimensionändern
            AddHandler Label1.MouseEnter, AddressOf HintergrundBlau
            AddHandler Label1.MouseLeave, AddressOf HintergrundControl
            tlpO.Controls.Add(Label1)
        Next
        Dim tlpKnöpfe As New TableLayoutPanel
        tlpKnöpfe.ColumnCount = 1
        tlpKnöpfe.RowCount = 2
        tlpKnöpfe.Height = 80
        tlpKnöpfe.CellBorderStyle = TableLayoutPanelCellBorderStyle.None
        tlpKnöpfe.Dock = DockStyle.Bottom

        Dim btnEinstellungen As New System.Windows.Forms.Button
        AddHandler btnEinstellungen.Click, AddressOf Einstellungen
        btnEinstellungen.Dock = DockStyle.Left
        btnEinstellungen.Width = 36
        intBreite = intBreite + btnEinstellungen.Width
        btnEinstellungen.Height = 36
        ToolTip1.SetToolTip(btnEinstellungen, "Einstellungen")
        btnEinstellungen.ImageList = ImageList1
        btnEinstellungen.ImageIndex = 0

        btnEinstellungen.FlatStyle = FlatStyle.Standard
        tlpKnöpfe.Controls.Add(btnEinstellungen)

        Dim btnEnde As New System.Windows.Forms.Button
        AddHandler btnEnde.Click, AddressOf Ende
        btnEnde.Dock = DockStyle.Left
        btnEnde.Width = 36
        intBreite = intBreite + btnEnde.Width
        btnEnde.Height = 36
        ToolTip1.SetToolTip(btnEnde, "Beenden")
        btnEnde.ImageAlign = ContentAlignment.MiddleCenter
        btnEnde.ImageList = ImageList1
        btnEnde.ImageIndex = 1
        btnEnde.FlatStyle = FlatStyle.Standard
        tlpKnöpfe.Controls.Add(btnEnde)
        tlpO.Controls.Add(tlpKnöpfe)

        GroupBox1.Controls.Add(tlpO)
        Me.Width = intBreite
        If bolAktivWarten Or bolAktivVermassen Then
            Timer1.Start()
        End If
    End Sub
    Sub Dimensionändern(sender As Object, e As EventArgs)
        ' Tag holds the Tables(0) row index set when the strip was built.
        Dim intIndex As Integer = CType(sender, Label).Tag
        If bolAktivVermassen Then
            Dim drPrefix As DataRow = DataSetSeDimPro.Tables(0).Rows(intIndex)
            Dim intTolid As Integer = drPrefix("Toleranz")
            Dim drToleranz As DataRow = DataSetSeDimPro.Tables(1).Rows(intTolid)
            BmDim.ÄndernLetzte(drPrefix, drToleranz)
        Else
            Dim drPrefix As DataRow = DataSetSeDimPro.Tables(0).Rows(intIndex)
            Dim intTolid As Integer = drPrefix("Toleranz")
            Dim drToleranz As DataRow = DataSetSeDimPro.Tables(1).Rows(intTolid)
            BmDim.aktuelleändern(drPrefix, drToleranz)
        End If

    End Sub
    ''' <summary>
    ''' Draws one preview in two passes: a throwaway 200×65 bitmap is used only to measure text and
    ''' find the width, then the final bitmap of that width and 70 high is drawn on. The result is
    ''' appended to imagearrayList, so callers must call it in row order after clearing the list.
    ''' </summary>
    Sub Grafikgenerieren(drPrefix As DataRow, drToleranz As DataRow, intNummer As Integer)
        bm = New Bitmap(200, 65)
        Dim gr As Graphics = Graphics.FromImage(bm)
        gr.Clear(Color.White)
        Dim f As New Font("Arial", 9.0F)
        Dim fSubfix As New Font("Arial", 7.0F)
        Dim fBeschr As New Font("Arial", 7.0F)
        Dim sRandLinks As Integer = 5
        Dim sOben As Integer = 3
        Dim sMaxBreiteSuperfix As Integer
        Dim sNominal As Integer
        Dim sKlasse As Integer
        Dim sToleranz As Integer
        Dim sTolplusminus As Integer

        Dim s2 As SizeF
        s2 = gr.MeasureString(drPrefix("Präfix").ToString, f)
        Dim sPrefixBreite As Integer = s2.Width
        Dim sAbstandPräfix As Integer = 3

        s2 = gr.MeasureString("8", f)
        ' "8", Superfix, Subfix and Subfix2 are all drawn at the same x one above another, so they
        ' share one column as wide as the widest of them.
        sMaxBreiteSuperfix = Math.Max(CInt(s2.Width), sMaxBreiteSuperfix)
        s2 = gr.MeasureString(drPrefix("Superfix").ToString, f)
        sMaxBreiteSuperfix = Math.Max(CInt(s2.Width), sMaxBreiteSuperfix)
        s2 = gr.MeasureString(drPrefix("Subfix").ToString, f)
        sMaxBreiteSuperfix = Math.Max(CInt(s2.Width), sMaxBreiteSuperfix)
        s2 = gr.MeasureString(drPrefix("Subfix2").ToString, f)
        sMaxBreiteSuperfix = Math.Max(CInt(s2.Width), sMaxBreiteSuperfix)

        Dim sAbstandSuperfix As Integer = 3

        s2 = gr.MeasureString(drPrefix("Suffix").ToString, f)
        Dim sSuffixBreite As Integer = s2.Width

        Dim sAbstandSuffix As Integer = 3

        If drToleranz("Nominal") = True Then
            sNominal = 0
        End If


        If drToleranz("Klasse").ToString <> "" Then
            s2 = gr.MeasureString(drToleranz("Klasse").ToString, f)
            sKlasse = s2.Width

        End If

        ' Of the four cases only one can match: with one value only, its width in the 7-point font
        ' counts; with both, the wider counts, because plus is drawn above minus at the same x.
        If drToleranz("ToleranzPlus").ToString = "" And drToleranz("ToleranzMinus").ToString = "" Then
            sToleranz = 0
        End If

        If drToleranz("ToleranzPlus").ToString <> "" And drToleranz("ToleranzMinus").ToString = "" Then
            s2 = gr.MeasureString(drToleranz("ToleranzPlus").ToString, fSubfix)
            sToleranz = s2.Width
        End If

        If drToleranz("ToleranzPlus").ToString = "" And drToleranz("ToleranzMinus").ToString <> "" Then
            s2 = gr.MeasureString(drToleranz("ToleranzMinus").ToString, fSubfix)
            sToleranz = s2.Width
        End If

        If drToleranz("ToleranzPlus").ToString <> "" And drToleranz("ToleranzMinus").ToString <> "" Then
            s2 = gr.MeasureString(drToleranz("ToleranzPlus").ToString, fSubfix)
            Dim s3 As SizeF
            s3 = gr.MeasureString(drToleranz("ToleranzMinus").ToString, fSubfix)
            sToleranz = Math.Max(s2.Width, s3.Width)
        End If


        s2 = gr.MeasureString(drPrefix("Beschriftung").ToString, fBeschr)
        ' The 5 pixels are a margin after the caption, which is the width floor if it is wider
        ' than the drawn line.
        Dim sBeschriftung As Integer = s2.Width + 5

        Dim sGesamtbreite As Integer
        ' Sum of margins and parts versus caption; prefix 20, column 10, suffix 15, class 12,
        ' tolerance 18 give 5+20+3+10+3+15+3+0+12+18+0 = 89, which beats a caption of 60+5 = 65,
        ' so the bitmap is 89 wide.
        sGesamtbreite = Math.Max(sRandLinks + sPrefixBreite + sAbstandPräfix + sMaxBreiteSuperfix + sAbstandSuperfix + sSuffixBreite + sAbstandSuffix + sNominal + sKlasse + sToleranz + sTolplusminus, sBeschriftung)

        gr.Dispose()
        bm.Dispose()
        bm = New Bitmap(sGesamtbreite, 70)
        gr = Graphics.FromImage(bm)
        gr.Clear(Color.White)
        gr.CompositingQuality = CompositingQuality.HighQuality
        gr.SmoothingMode = SmoothingMode.HighQuality
        gr.TextRenderingHint = Drawing.Text.TextRenderingHint.ClearTypeGridFit
        gr.DrawString(drPrefix("Beschriftung").ToString, fBeschr, System.Drawing.Brushes.DarkBlue, 0, 0)
        ' The main line sits at y = 3 + 20 + 3 = 26, below the caption drawn at y = 0.
        gr.DrawString(drPrefix("Präfix").ToString, f, System.Drawing.Brushes.Black, sRandLinks, sOben + 20 + 3)
        ' Column 8 of the prefix row picks the frame: 0 draws none, 1 draws a rectangle, and other
        ' values also draw none.
        Select Case CInt(drPrefix(8))
            Case 0
            Case 1
                Dim x1 As Integer = 6
                Dim y1 As Integer = 23
                ' Inset by 6 at the sides and 23 at top and bottom; for an 89×70 bitmap the frame
                ' is at (6,23) and is 77×24.
                Dim rect As New Rectangle(x1, y1, bm.Width - 2 * x1, bm.Height - 2 * y1)
                gr.DrawRectangle(Pens.Black, rect)
        End Select

        ' "Leer" False draws the "8" in black, True in light gray.
        If drToleranz("Leer") = False Then
            gr.DrawString("8", f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix, sOben + 20 + 3)
        Else
            gr.DrawString("8", f, System.Drawing.Brushes.LightGray, sRandLinks + sPrefixBreite + sAbstandPräfix, sOben + 20 + 3)
        End If
        gr.DrawString(drPrefix("Superfix").ToString, f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix, sOben + 10)
        gr.DrawString(drPrefix("Subfix").ToString, f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix, sOben + 37)
        gr.DrawString(drPrefix("Subfix2").ToString, f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix, sOben + 49)

        If drToleranz("Klasse").ToString <> "" Then
            gr.DrawString(drToleranz("Klasse").ToString, f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix + sMaxBreiteSuperfix + sAbstandSuperfix, sOben + 20 + 3)
        End If

        If drToleranz("ToleranzPlus").ToString <> "" Or drToleranz("ToleranzMinus").ToString <> "" Then
            ' Tolerance values start after the class text, with plus at y 16 and minus at y 26, to
            ' the right of the shared column.
            gr.DrawString(drToleranz("ToleranzPlus").ToString, fSubfix, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix + sMaxBreiteSuperfix + sAbstandSuperfix + sKlasse, sOben + 10 + 3)
            gr.DrawString(drToleranz("ToleranzMinus").ToString, fSubfix, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix + sMaxBreiteSuperfix + sAbstandSuperfix + sKlasse, sOben + 20 + 3)
        End If
        gr.DrawString(drPrefix("Suffix").ToString, f, System.Drawing.Brushes.Black, sRandLinks + sPrefixBreite + sAbstandPräfix + sMaxBreiteSuperfix + sAbstandSuperfix + sNominal + sKlasse + sToleranz + sTolplusminus, sOben + 20 + 3)
        ' The bitmap is kept undisposed because a label displays it; only the Graphics and fonts
        ' are freed.
        imagearrayList.Add(bm)
        gr.Dispose()
        f.Dispose()
        fSubfix.Dispose()
        fBeschr.Dispose()
    End Sub
    
    Private Sub SplashScreen1_MouseDown(sender As Object, e As MouseEventArgs) Handles Me.MouseDown

        ' Each click on the form toggles between a bare borderless strip and a tool window with a
        ' caption and control box.
        If bolTitelleiste = True Then
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.None
            Me.ControlBox = False
            Me.Text = " "
            bolTitelleiste = False
        Else
            Me.FormBorderStyle = Windows.Forms.FormBorderStyle.FixedToolWindow
            Me.Text = "SeDimPro V2.4 für Solid Edge 2019"
            Me.ControlBox = True
            bolTitelleiste = True
        End If
    End Sub

    Private Sub Timer1_Tick(sender As System.Object, e As System.EventArgs) Handles Timer1.Tick
        ' While bolAktivVermassen is set, the selection count is not polled; the window is just
        ' kept in front.
        If bolAktivVermassen Then
            Me.TopMost = True
            Me.Show()

            Exit Sub
        End If
        Try
            ' Any exception from the query or display is swallowed, leaving the window as it was
            ' until the next tick.
            intAnzahlSelektierte = BmDim.MarkierteVorhanden
            GroupBox1.Text = "Anzahl selektierte Bemassungen: " + intAnzahlSelektierte.ToString
            ' A count of 0 or -1 pushes the window back; any other count brings it to the front.
            If intAnzahlSelektierte = -1 Or intAnzahlSelektierte = 0 Then
                Me.TopMost = False
                Me.SendToBack()
            Else
                Me.TopMost = True
                Me.Show()
            End If
        Catch ex As Exception
        End Try

    End Sub

End Class
