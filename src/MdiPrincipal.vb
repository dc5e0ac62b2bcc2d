' Designer part of the main form class, declaring one DevExpress accordion element, two DevExpress
' grid control and grid view pairs, and a public DataTable field.
Imports System.IO
Imports System.Data.OleDb
Imports System.Deployment.Application

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class MdiPrincipal
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents ComplementoProventosPensaoElement As DevExpress.XtraBars.Navigation.AccordionControlElement
    ''' <summary>
    ''' WithEvents lets methods in this class subscribe to these controls' events through Handles
    ''' clauses.
    ''' </summary>
    Friend WithEvents CSVGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents CSVGridView As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents HistoricoGridControl As DevExpress.XtraGrid.GridControl
    Friend WithEvents HistoricoGridView As DevExpress.XtraGrid.Views.Grid.GridView

    ''' <summary>
    ''' Declared without an initializer, so it is Nothing until assigned; readers must allow for
    ''' that.
    ''' </summary>
    Public dt As DataTable

End Class
