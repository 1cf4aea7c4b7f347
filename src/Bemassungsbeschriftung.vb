' Attaches to a running Solid Edge instance and reads or rewrites the dimensions on the active
' draft sheet. It fills in prefix, superfix, subfix and suffix texts and picks a tolerance display
' type from two DataRows. Each public method fetches the application, document, sheet and
' collections anew through GetObject and stores them in the shared fields, so no method depends on
' another having run first. count and MarkierteVorhanden let a caller check whether a draft is
' active and whether the selection holds only dimensions, before ÄndernLetzte or aktuelleändern
' change the last or the selected dimensions. Two registry helpers read string values under
' HKEY_CURRENT_USER.
Option Explicit On
Option Strict On
Imports SolidEdgeFramework
Imports SolidEdgeFrameworkSupport
Imports SolidEdgeDraft
Imports System.Windows.Forms
Imports System.Runtime.InteropServices
Public Class Bemassungsbeschriftung
    ''' <summary>
    ''' Module-level COM references shared by all methods; each method overwrites the ones it uses,
    ''' and objDim keeps the last dimension a method touched.
    ''' </summary>
    Dim objApp As SolidEdgeFramework.Application
    Dim objDoc As SolidEdgeDraft.DraftDocument
    Dim objSheet As SolidEdgeDraft.Sheet
    Dim objline As SolidEdgeFrameworkSupport.Line2d
    Dim objDim As SolidEdgeFrameworkSupport.Dimension
    Dim objViews As SolidEdgeDraft.DrawingViews
    Dim objView As SolidEdgeDraft.DrawingView
    Dim objDimstyles As SolidEdgeFrameworkSupport.DimensionStyles
    Dim objDimstyle As SolidEdgeFrameworkSupport.DimensionStyle
    Dim objSelectSet As SolidEdgeFramework.SelectSet
    Dim objDimensions As SolidEdgeFrameworkSupport.Dimensions

    ''' <summary>
    ''' Changes only the dimension with the highest index on the active sheet. With no dimensions,
    ''' nothing is changed.
    ''' </summary>
    Sub ÄndernLetzte(ByVal drowPräfix As DataRow, ByVal drowToleranz As DataRow)

        'Verbindung mit SolidEdge
        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
        objApp.Activate()
        ' CType throws InvalidCastException when the active document is not a draft, and this
        ' method has no Try around it, so the exception reaches the caller.
        objDoc = CType(objApp.ActiveDocument, SolidEdgeDraft.DraftDocument)

        objDimstyles = CType(objDoc.DimensionStyles, SolidEdgeFrameworkSupport.DimensionStyles)
        objSheet = objDoc.ActiveSheet
        objSelectSet = objDoc.SelectSet

        objDimensions = CType(objSheet.Dimensions, SolidEdgeFrameworkSupport.Dimensions)
        ' Dimensions is 1-based, so Item(icount) is the one with the highest index; with 4
        ' dimensions it is Item(4).
        Dim icount = objDimensions.Count
        If icount <> 0 Then
            objDim = objDimensions.Item(icount)
            objDim.PrefixString = drowPräfix("Präfix").ToString
            objDim.SuperfixString = drowPräfix("Superfix").ToString
            objDim.SubfixString = drowPräfix("Subfix").ToString
            objDim.SubfixString2 = drowPräfix("Subfix2").ToString
            objDim.SuffixString = drowPräfix("Suffix").ToString
            ' Here the subfix alignment is 0, while aktuelleändern uses 1 for selected dimensions.
            objDim.SubfixAlignment = CType(0, SolidEdgeFrameworkSupport.SubfixAlignmentConstants)  'horizontal = 0   vertikal = 1

            'hier die Tolleranzen einsetzen
            Select Case drowToleranz("Nominal").ToString
                ' Nominal is compared as text, so only "True" and "False" as produced by
                ' Boolean.ToString match; any other value, including an empty one, leaves
                ' DisplayType as it was.
                Case "True" 'BemaßungsWert Nominal
                    objDim.DisplayType = CType(1, SolidEdgeFrameworkSupport.DimDispTypeConstants)

                Case "False"
                    'TOLLERANZ PLUSMINUS
                    Select Case drowToleranz("Klasse").ToString
                        ' An empty Klasse means explicit plus and minus limits. Any non-empty
                        ' Klasse is written as the tolerance symbol with display type 3 instead,
                        ' and ToleranzPlus and ToleranzMinus are then not used.
                        Case ""
                            objDim.DisplayType = CType(2, SolidEdgeFrameworkSupport.DimDispTypeConstants)
                            objDim.PrimaryUpperTolerance = drowToleranz("ToleranzPlus").ToString
                            objDim.PrimaryLowerTolerance = drowToleranz("ToleranzMinus").ToString

                        Case Else
                            objDim.DisplayType = CType(3, SolidEdgeFrameworkSupport.DimDispTypeConstants)   'ISO-KLASSE
                            objDim.PrimaryToleranceSymbol = drowToleranz("Klasse").ToString
                    End Select
            End Select

            ' This runs after the tolerance block, so Leer "True" overrides whatever display type
            ' that block chose; for example, Nominal "False" with an empty Klasse gives 2, and
            ' Leer "True" then turns it into 8.
            Select Case drowToleranz("Leer").ToString
                Case "True"
                    objDim.DisplayType = CType(8, SolidEdgeFrameworkSupport.DimDispTypeConstants)    ' keine Bemaßung anzeigen!!!! Preferences
            End Select

            'gehoert unter Preferences - Drawing/Misc nicht als eigenständige Bemaßung
            objDim.Style.AutoSuppressDiameter = True

        ' Column 8 of drowPräfix is read by position, not by name. Its "1" overrides both earlier
        ' choices with type 5, while "0" or any other value keeps them. The Catch absorbs the
        ' exception raised when the row has fewer than nine columns.
        Try
            Dim sausgabe As String = drowPräfix(8).ToString
            If sausgabe = "0" Then
                'konventionelle Bemaßung
            ElseIf sausgabe = "1" Then
                objDim.DisplayType = CType(5, SolidEdgeFrameworkSupport.DimDispTypeConstants)
            End If
        Catch ex As Exception

        End Try
        End If


    End Sub

    ''' <summary>
    ''' Returns the Value of every dimension on the active sheet in index order 1 to Count; a sheet
    ''' without dimensions gives an empty list. Exceptions from GetObject or the draft cast are not
    ''' caught.
    ''' </summary>
    Function alleAuflisten() As ArrayList

        alleAuflisten = New ArrayList

        'Verbindung mit SolidEdge
        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
        objApp.Activate()
        objDoc = CType(objApp.ActiveDocument, SolidEdgeDraft.DraftDocument)

        objDimstyles = CType(objDoc.DimensionStyles, SolidEdgeFrameworkSupport.DimensionStyles)
        alleAuflisten.Clear()

        objSheet = objDoc.ActiveSheet
        objDimensions = CType(objSheet.Dimensions, SolidEdgeFrameworkSupport.Dimensions)
        For icount As Integer = 1 To objDimensions.Count
            alleAuflisten.Add(objDimensions.Item(icount).Value)
        Next
    End Function

    ''' <summary>
    ''' Returns the number of dimensions on the active sheet, or -1 when the active environment is
    ''' not named "Detail" or when any step throws, such as GetObject finding no running instance. A
    ''' draft with no dimensions gives 0, so callers must tell 0 and -1 apart.
    ''' </summary>
    Function count() As Integer

        Dim objEnvironment As SolidEdgeFramework.Environment

        Try
            objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
            objEnvironment = objApp.ActiveEnvironment
            If objEnvironment.Name.ToString = "Detail" Then

                objDoc = CType(objApp.ActiveDocument, SolidEdgeDraft.DraftDocument)

                objDimstyles = CType(objDoc.DimensionStyles, SolidEdgeFrameworkSupport.DimensionStyles)
                objSheet = objDoc.ActiveSheet

                objDimensions = CType(objSheet.Dimensions, SolidEdgeFrameworkSupport.Dimensions)

                Return objDimensions.Count
            Else
                Return -1
            End If

        Catch ex As Exception
            Return -1
        End Try


    End Function

    ''' <summary>
    ''' Returns 0 for an empty selection, the selection count when every selected item casts to
    ''' Dimension, and -1 as soon as one item fails the cast; three selected dimensions give 3,
    ''' while two dimensions and a line give -1. If connecting or reading the selection throws, the
    ''' outer Catch leaves without a Return, so the function yields the Integer default 0.
    ''' </summary>
    Function MarkierteVorhanden() As Integer

        Try
            objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
            objDoc = CType(objApp.ActiveDocument, SolidEdgeDraft.DraftDocument)
            objSheet = objDoc.ActiveSheet

            objSelectSet = objDoc.SelectSet

            If objSelectSet.Count = 0 Then
                Return 0
                Exit Function
            End If

            Dim intAnzahl = objSelectSet.Count
            Dim zaehl As Integer

            Try
                ' zaehl records the last index reached, so after a complete loop it equals
                ' intAnzahl.
                For i As Integer = 1 To objSelectSet.Count
                    objDim = CType(objSelectSet.Item(i), SolidEdgeFrameworkSupport.Dimension)
                    zaehl = i
                Next

            Catch ex As Exception
                Return -1
                Exit Function
            End Try

            If intAnzahl = zaehl Then
                Return intAnzahl
            Else
                Return -1
            End If

        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Applies the same texts and tolerance rules as ÄndernLetzte to every item in the selection
    ''' instead of only the last dimension. The cast at the top of the loop throws for a
    ''' non-dimension item and ends the method, leaving earlier items already changed; a positive
    ''' result from MarkierteVorhanden means every item passes this cast.
    ''' </summary>
    Sub aktuelleändern(ByVal drowPräfix As DataRow, ByVal drowToleranz As DataRow)

        'Verbindung mit SolidEdge
        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
        objDoc = CType(objApp.ActiveDocument, SolidEdgeDraft.DraftDocument)

        objDimstyles = CType(objDoc.DimensionStyles, SolidEdgeFrameworkSupport.DimensionStyles)
        objSheet = objDoc.ActiveSheet
        objSelectSet = objDoc.SelectSet

        ' Change each dimension's prefix.
        For iCount As Integer = 1 To objSelectSet.Count

            objDim = CType(objSelectSet.Item(iCount), SolidEdgeFrameworkSupport.Dimension)
            objDim.PrefixString = drowPräfix("Präfix").ToString
            objDim.SuperfixString = drowPräfix("Superfix").ToString
            objDim.SubfixString = drowPräfix("Subfix").ToString
            objDim.SubfixString2 = drowPräfix("Subfix2").ToString
            objDim.SubfixAlignment = CType(1, SolidEdgeFrameworkSupport.SubfixAlignmentConstants) ' unten, weil sonst zu hoch
            objDim.SuffixString = drowPräfix("Suffix").ToString


            'hier die Tolleranzen einsetzen
            Select Case drowToleranz("Nominal").ToString
                Case "True" 'BemaßungsWert Nominal
                    objDim.DisplayType = CType(1, SolidEdgeFrameworkSupport.DimDispTypeConstants)

                Case "False"
                    'TOLLERANZ PLUSMINUS
                    Select Case drowToleranz("Klasse").ToString
                        Case ""
                            'Bei VBTools in Klasse das einsetzen, was in objDim.PrimaryToleranceSymbol gespeidert ist

                            objDim.DisplayType = CType(2, SolidEdgeFrameworkSupport.DimDispTypeConstants)
                            objDim.PrimaryUpperTolerance = drowToleranz("ToleranzPlus").ToString
                            objDim.PrimaryLowerTolerance = drowToleranz("ToleranzMinus").ToString

                        Case Else


                            objDim.DisplayType = CType(3, SolidEdgeFrameworkSupport.DimDispTypeConstants)   'ISO-KLASSE
                            objDim.PrimaryToleranceSymbol = drowToleranz("Klasse").ToString
                    End Select
            End Select


            'Werte nicht anzeigen
            Select Case drowToleranz("Leer").ToString
                Case "True"
                    objDim.DisplayType = CType(8, SolidEdgeFrameworkSupport.DimDispTypeConstants)    ' keine Bemaßung anzeigen!!!! Preferences
            End Select

            'gehoert unter Preferences - Drawing/Misc   nicht als eigenständige Bemaßung anzeigen
            objDim.Style.AutoSuppressDiameter = True


        ' Unlike in ÄndernLetzte, this step runs for each dimension inside the loop and also maps
        ' "0", "2" and "3". Column 8 therefore overrides the Nominal, Klasse and Leer choices; for
        ' example, Leer "True" sets 8, but a column-8 value of "2" then sets 2.
        Try
            ' Each selected dimension gets the column-8 display type. Values other than "0" to
            ' "3" leave it unchanged.
            Dim sausgabe As String = drowPräfix(8).ToString
            If sausgabe = "0" Then
                'konventionelle Bemaßung
                objDim.DisplayType = CType(1, SolidEdgeFrameworkSupport.DimDispTypeConstants)

            ElseIf sausgabe = "1" Then
                objDim.DisplayType = CType(5, SolidEdgeFrameworkSupport.DimDispTypeConstants)
            ElseIf sausgabe = "2" Then
                objDim.DisplayType = CType(2, SolidEdgeFrameworkSupport.DimDispTypeConstants)
            ElseIf sausgabe = "3" Then
                objDim.DisplayType = CType(3, SolidEdgeFrameworkSupport.DimDispTypeConstants)
            End If
        Catch ex As Exception

        End Try
        Next iCount

    End Sub


    ''' <summary>
    ''' Attaches to the running instance and starts the command whose numeric ID is passed; the Long
    ''' is cast straight to SolidEdgeCommandConstants with no range check.
    ''' </summary>
    Sub SeApplication(ByVal ID As Long)

        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdgeFramework.Application)
        objApp.StartCommand(CType(ID, SolidEdgeFramework.SolidEdgeCommandConstants))

    End Sub

    ''' <summary>
    ''' Reports whether sEntry exists under HKEY_CURRENT_USER\sKey. A missing key makes OpenSubKey
    ''' return Nothing and a missing value makes GetValue return Nothing; either way the next call
    ''' throws and the Catch returns False.
    ''' </summary>
    Function IsValue(ByVal sKey As String, ByVal sEntry As String) As Boolean

        Dim Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

        Try
            Dim sValue As String
            ' Opening with write access needs write permission on the key; without it OpenSubKey
            ' throws and the method returns False.
            Dim rKey As Microsoft.Win32.RegistryKey = Reg.OpenSubKey(sKey, True)
            sValue = rKey.GetValue(sEntry).ToString
            rKey.Close()

            Return True
            Exit Function

        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Same lookup as IsValue, returning the value as text, or "" when the key or value is missing
    ''' or cannot be opened. An existing empty string value also gives "", so IsValue is needed to
    ''' tell the two cases apart.
    ''' </summary>
    Function ReadValue(ByVal sKey As String, ByVal sEntry As String) As String
        Dim Reg As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.CurrentUser

        Try
            Dim sValue As String
            Dim rKey As Microsoft.Win32.RegistryKey = Reg.OpenSubKey(sKey, True)
            sValue = rKey.GetValue(sEntry).ToString
            rKey.Close()

            Return sValue
            Exit Function

        Catch ex As Exception
            Return ""
        End Try

    End Function

End Class
