' Stand-in for the DevExpress ribbon (DevExpress.XtraBars.Ribbon: RibbonForm, RibbonControl,
' RibbonStatusBar, RibbonPage, RibbonPageGroup) and the bar items (DevExpress.XtraBars: BarItem,
' BarButtonItem, BarCheckItem, BarSubItem, LinkPersistInfo). Only AudespImportacaoForm's designer
' uses them, and that form is never opened: they keep the values the designer sets.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraBars

    Public Class BarItem
        Inherits Component

        Public Property Caption As String
        Public Property Enabled As Boolean = True
        Public Property Id As Integer
        Public Property Name As String
        Public ReadOnly Property ImageOptions As New ImageOptions
    End Class

    Public Class BarButtonItem
        Inherits BarItem
    End Class

    Public Class BarCheckItem
        Inherits BarItem
    End Class

    Public Class BarSubItem
        Inherits BarItem

        Public ReadOnly Property LinksPersistInfo As New List(Of LinkPersistInfo)
    End Class

    Public Class LinkPersistInfo
        Friend ReadOnly Item As BarItem

        Public Sub New(item As BarItem)
            Me.Item = item
        End Sub
    End Class

End Namespace

Namespace DevExpress.XtraBars.Ribbon

    Public Enum RibbonCaptionAlignment
        Center
    End Enum

    Public Enum RibbonControlStyle
        TabletOffice
    End Enum

    Public Enum ShowPageHeadersMode
        Show
    End Enum

    Public Class RibbonPageGroup
        Inherits Component

        Public Property Name As String
        Public Property Text As String
        Public ReadOnly Property ItemLinks As New List(Of BarItem)
    End Class

    Public Class RibbonPage
        Inherits Component

        Public Property Name As String
        Public Property Text As String
        Public ReadOnly Property Groups As New List(Of RibbonPageGroup)
    End Class

    ''' <summary>
    ''' Nothing here draws the pages, groups or items, and EndInit does nothing, whereas the
    ''' DevExpress ribbon builds and paints its tabs and links from these collections.
    ''' </summary>
    Public Class RibbonControl
        Inherits Control
        Implements ISupportInitialize

        Public ReadOnly Property ExpandCollapseItem As New BarButtonItem
        Public ReadOnly Property Items As New List(Of BarItem)
        Public ReadOnly Property Pages As New List(Of RibbonPage)
        Public Property MaxItemId As Integer
        Public Property RibbonCaptionAlignment As RibbonCaptionAlignment
        Public Property RibbonStyle As RibbonControlStyle
        Public Property ShowApplicationButton As DefaultBoolean
        Public Property ShowExpandCollapseButton As DefaultBoolean
        Public Property ShowPageHeadersMode As ShowPageHeadersMode

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RibbonStatusBar
        Inherits Control

        Public Property Ribbon As RibbonControl
    End Class

    Public Class RibbonForm
        Inherits Form

        Public ReadOnly Property Appearance As New AppearanceObject
        Public Property Ribbon As RibbonControl
        Public Property StatusBar As RibbonStatusBar
    End Class

End Namespace
