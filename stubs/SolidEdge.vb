' STAND-IN for the CAD program's automation types. The CAD program is a host that is not rebuilt
' here; this plain stand-in holds only the members that SeDimPro2 calls, so that its code runs.
' The running instance is a draft file named by the environment variable SEDIMPRO_DRAFT:
'   <Draft Environment="Detail">
'     <Dimension Selected="true" Value="25" />   (sheet elements in order; Selected="true" marks
'     <Line />                                    the selection)
'   </Draft>
' No variable or no file means that no instance runs. Every connection reads the file afresh, and
' every change to a dimension and every started command is written back to it at once.
Namespace SolidEdgeFramework

    Public Module StandInConnection
        ''' <summary>
        ''' Takes the place of Visual Basic's GetObject (the COM lookup of a running instance) for the
        ''' files that import this namespace. Throws as GetObject does when no instance runs.
        ''' </summary>
        Public Function GetObject(Optional PathName As String = Nothing, Optional [Class] As String = Nothing) As Object
            Dim strDraft As String = System.Environment.GetEnvironmentVariable("SEDIMPRO_DRAFT")
            If String.IsNullOrEmpty(strDraft) OrElse Not IO.File.Exists(strDraft) Then
                Throw New Exception("Cannot create ActiveX component.")
            End If
            Return New Application(strDraft)
        End Function
    End Module

    Public Class Application
        Friend ReadOnly Draft As XDocument
        Private ReadOnly strDraft As String

        Friend Sub New(strDraft As String)
            Me.strDraft = strDraft
            Draft = XDocument.Load(strDraft)
        End Sub

        Friend Sub Save()
            Draft.Save(strDraft)
        End Sub

        ''' <summary>A Dimension element gives a Dimension, any other sheet element a Line2d.</summary>
        Friend Function SheetElement(el As XElement) As Object
            If el.Name = "Dimension" Then Return New SolidEdgeFrameworkSupport.Dimension(Me, el)
            Return New SolidEdgeFrameworkSupport.Line2d()
        End Function

        Public Sub Activate()
        End Sub

        Public ReadOnly Property ActiveDocument As Object
            Get
                Return New SolidEdgeDraft.DraftDocument(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveEnvironment As Environment
            Get
                Return New Environment(CStr(Draft.Root.Attribute("Environment")))
            End Get
        End Property

        ''' <summary>Records the command in the draft file as a Command element.</summary>
        Public Sub StartCommand(CommandID As SolidEdgeCommandConstants)
            Draft.Root.Add(New XElement("Command", CInt(CommandID)))
            Save()
        End Sub
    End Class

    Public Class Environment
        Public ReadOnly Property Name As String

        Friend Sub New(strName As String)
            Name = strName
        End Sub
    End Class

    ''' <summary>A 1-based list, as the collections of the CAD program: Item(Count) is the last entry.</summary>
    Public MustInherit Class StandInList(Of T)
        Private ReadOnly lstItems As List(Of T)

        Friend Sub New(lstItems As List(Of T))
            Me.lstItems = lstItems
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return lstItems.Count
            End Get
        End Property

        Public Function Item(Index As Integer) As T
            Return lstItems(Index - 1)
        End Function
    End Class

    Public Class SelectSet
        Inherits StandInList(Of Object)

        Friend Sub New(lstItems As List(Of Object))
            MyBase.New(lstItems)
        End Sub
    End Class

    Public Enum SolidEdgeCommandConstants
        StandInCommand = 0
    End Enum

End Namespace

Namespace SolidEdgeFrameworkSupport

    Public Class Dimensions
        Inherits SolidEdgeFramework.StandInList(Of Dimension)

        Friend Sub New(lstDimensions As List(Of Dimension))
            MyBase.New(lstDimensions)
        End Sub
    End Class

    ''' <summary>A Dimension element of the draft file; each property set is written back at once.</summary>
    Public Class Dimension
        Private ReadOnly objApp As SolidEdgeFramework.Application
        Private ReadOnly el As XElement

        Friend Sub New(objApp As SolidEdgeFramework.Application, el As XElement)
            Me.objApp = objApp
            Me.el = el
        End Sub

        Friend Sub SetValue(strName As String, value As Object)
            el.SetAttributeValue(strName, value)
            objApp.Save()
        End Sub

        Public ReadOnly Property Value As Double
            Get
                Return CDbl(el.Attribute("Value"))
            End Get
        End Property

        Public WriteOnly Property PrefixString As String
            Set(value As String)
                SetValue("PrefixString", value)
            End Set
        End Property

        Public WriteOnly Property SuperfixString As String
            Set(value As String)
                SetValue("SuperfixString", value)
            End Set
        End Property

        Public WriteOnly Property SubfixString As String
            Set(value As String)
                SetValue("SubfixString", value)
            End Set
        End Property

        Public WriteOnly Property SubfixString2 As String
            Set(value As String)
                SetValue("SubfixString2", value)
            End Set
        End Property

        Public WriteOnly Property SuffixString As String
            Set(value As String)
                SetValue("SuffixString", value)
            End Set
        End Property

        Public WriteOnly Property SubfixAlignment As SubfixAlignmentConstants
            Set(value As SubfixAlignmentConstants)
                SetValue("SubfixAlignment", CInt(value))
            End Set
        End Property

        Public WriteOnly Property DisplayType As DimDispTypeConstants
            Set(value As DimDispTypeConstants)
                SetValue("DisplayType", CInt(value))
            End Set
        End Property

        Public WriteOnly Property PrimaryUpperTolerance As String
            Set(value As String)
                SetValue("PrimaryUpperTolerance", value)
            End Set
        End Property

        Public WriteOnly Property PrimaryLowerTolerance As String
            Set(value As String)
                SetValue("PrimaryLowerTolerance", value)
            End Set
        End Property

        Public WriteOnly Property PrimaryToleranceSymbol As String
            Set(value As String)
                SetValue("PrimaryToleranceSymbol", value)
            End Set
        End Property

        Public ReadOnly Property Style As DimensionStyle
            Get
                Return New DimensionStyle(Me)
            End Get
        End Property
    End Class

    ''' <summary>The dimension's style; its flag is kept on the dimension's element.</summary>
    Public Class DimensionStyle
        Private ReadOnly objDim As Dimension

        Friend Sub New(objDim As Dimension)
            Me.objDim = objDim
        End Sub

        Public WriteOnly Property AutoSuppressDiameter As Boolean
            Set(value As Boolean)
                objDim.SetValue("AutoSuppressDiameter", value)
            End Set
        End Property
    End Class

    Public Class DimensionStyles
    End Class

    Public Class Line2d
    End Class

    Public Enum SubfixAlignmentConstants
        StandInAlignment = 0
    End Enum

    Public Enum DimDispTypeConstants
        StandInDisplayType = 0
    End Enum

End Namespace

Namespace SolidEdgeDraft

    Public Class DraftDocument
        Private ReadOnly objApp As SolidEdgeFramework.Application

        Friend Sub New(objApp As SolidEdgeFramework.Application)
            Me.objApp = objApp
        End Sub

        Public ReadOnly Property DimensionStyles As Object
            Get
                Return New SolidEdgeFrameworkSupport.DimensionStyles()
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Sheet
            Get
                Return New Sheet(objApp)
            End Get
        End Property

        Public ReadOnly Property SelectSet As SolidEdgeFramework.SelectSet
            Get
                Return New SolidEdgeFramework.SelectSet(objApp.Draft.Root.Elements().
                    Where(Function(el) CStr(el.Attribute("Selected")) = "true").
                    Select(Function(el) objApp.SheetElement(el)).ToList())
            End Get
        End Property
    End Class

    Public Class Sheet
        Private ReadOnly objApp As SolidEdgeFramework.Application

        Friend Sub New(objApp As SolidEdgeFramework.Application)
            Me.objApp = objApp
        End Sub

        Public ReadOnly Property Dimensions As Object
            Get
                Return New SolidEdgeFrameworkSupport.Dimensions(objApp.Draft.Root.Elements("Dimension").
                    Select(Function(el) New SolidEdgeFrameworkSupport.Dimension(objApp, el)).ToList())
            End Get
        End Property
    End Class

    Public Class DrawingViews
    End Class

    Public Class DrawingView
    End Class

End Namespace
