' The stand-in's draft file is named by a process-wide variable, and the forms share one display.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Module Hilfen

    ''' <summary>Writes a draft file for the CAD stand-in in a temporary folder and points the stand-in at it.</summary>
    Function Zeichnung(strElemente As String, Optional strUmgebung As String = "Detail") As String
        Dim strPfad As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString() & ".xml")
        File.WriteAllText(strPfad, "<Draft Environment=""" & strUmgebung & """>" & strElemente & "</Draft>")
        Environment.SetEnvironmentVariable("SEDIMPRO_DRAFT", strPfad)
        Return strPfad
    End Function

    Sub KeineInstanz()
        Environment.SetEnvironmentVariable("SEDIMPRO_DRAFT", Nothing)
    End Sub

    ''' <summary>What the program wrote to each dimension of the draft file, in a fixed order.</summary>
    Function Bemassungen(strPfad As String) As List(Of String())
        Dim strNamen() As String = {"PrefixString", "SuperfixString", "SubfixString", "SubfixString2", "SuffixString",
            "SubfixAlignment", "DisplayType", "PrimaryUpperTolerance", "PrimaryLowerTolerance", "PrimaryToleranceSymbol",
            "AutoSuppressDiameter"}
        Return XDocument.Load(strPfad).Root.Elements("Dimension").
            Select(Function(el) strNamen.Select(Function(n) CStr(el.Attribute(n))).ToArray()).ToList()
    End Function

    ''' <summary>The shipped data file, as the program reads it.</summary>
    Function Daten() As DataSet
        Dim ds As New DataSet()
        ds.ReadXml(Path.Combine(Path.GetDirectoryName(GetType(SplashScreen1).Assembly.Location), "SeDimPro.xml"), XmlReadMode.ReadSchema)
        Return ds
    End Function

    ''' <summary>Shows the toolbar as the start does; strOrdner replaces the exe's folder for the data file.</summary>
    Function Toolbar(Optional strOrdner As String = Nothing) As SplashScreen1
        ' Under Mono a paint message left by the last test's toolbar, handled once a new window shows,
        ' throws and closes every form.
        Dim ende As Date = Date.Now.AddMilliseconds(300)
        While Date.Now < ende
            Application.DoEvents()
        End While
        Dim f As New SplashScreen1()
        If strOrdner IsNot Nothing Then f.strAppPath = strOrdner
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    Function Alle(Of T As Control)(c As Control) As List(Of T)
        Dim lst As List(Of T) = c.Controls.OfType(Of T)().ToList()
        For Each k As Control In c.Controls
            lst.AddRange(Alle(Of T)(k))
        Next
        Return lst
    End Function

    ''' <summary>What a click on the style's image runs.</summary>
    Sub Klicken(f As SplashScreen1, intStil As Integer)
        f.Dimensionändern(Alle(Of Label)(f).First(Function(l) CInt(l.Tag) = intStil), EventArgs.Empty)
    End Sub

    ''' <summary>A style image's upper limit (y 12 to 22) is drawn right of its class on the value line (y 28 to 34).</summary>
    Sub GrenzeNachKlasse(bm As Bitmap)
        Dim dunkel = Function(y0 As Integer, y1 As Integer) Enumerable.Range(0, bm.Width).
            Where(Function(x) Enumerable.Range(y0, y1 - y0 + 1).Any(Function(y) bm.GetPixel(x, y).G < 128))
        Assert.True(dunkel(12, 22).Min() > dunkel(28, 34).Max())
    End Sub

    Sub Warten(bedingung As Func(Of Boolean))
        Dim ende As Date = Date.Now.AddSeconds(5)
        While Not bedingung() AndAlso Date.Now < ende
            Application.DoEvents()
        End While
        Assert.True(bedingung())
    End Sub

    ''' <summary>
    ''' Opens the settings from the toolbar's settings button and runs arbeit on the modal dialog
    ''' while it is open, then closes it with "Speichern und schliessen".
    ''' </summary>
    Sub InEinstellungen(f As SplashScreen1, arbeit As Action(Of frmEinstellungen))
        Dim fehler As Exception = Nothing
        Dim t As New Timer With {.Interval = 50}
        AddHandler t.Tick, Sub()
                               Dim dlg As frmEinstellungen = Application.OpenForms.OfType(Of frmEinstellungen)().FirstOrDefault()
                               If dlg Is Nothing Then Return
                               t.Stop()
                               Try
                                   arbeit(dlg)
                               Catch ex As Exception
                                   fehler = ex
                               End Try
                               dlg.btSaveClose.PerformClick()
                           End Sub
        t.Start()
        Alle(Of Button)(f)(0).PerformClick()
        t.Dispose()
        If fehler IsNot Nothing Then Throw New Exception("in the settings dialog", fehler)
    End Sub
End Module
