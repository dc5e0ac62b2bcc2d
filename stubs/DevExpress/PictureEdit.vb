' Stand-in for the DevExpress PictureEdit (DevExpress.XtraEditors) and its Properties
' (RepositoryItemPictureEdit): a Windows Forms control that shows the image in EditValue,
' centred (an animated GIF keeps running, as in a PictureBox).
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors.Controls

    Public Enum CameraMenuItemVisibility
        Auto
    End Enum

End Namespace

Namespace DevExpress.XtraEditors.Repository

    Public Class RepositoryItemPictureEdit
        Inherits RepositoryItem

        Public Property ShowCameraMenuItem As CameraMenuItemVisibility
        Public Property ZoomAccelerationFactor As Double = 1.0R
    End Class

End Namespace

Namespace DevExpress.XtraEditors

    Public Class PictureEdit
        Inherits Control

        Private ReadOnly Quadro As New PictureBox With {.Dock = DockStyle.Fill, .SizeMode = PictureBoxSizeMode.CenterImage}
        Private _editValue As Object

        Public ReadOnly Property Properties As New RepositoryItemPictureEdit

        Public Sub New()
            Properties.Dono = Me
            Controls.Add(Quadro)
        End Sub

        Public Property EditValue As Object
            Get
                Return _editValue
            End Get
            Set(value As Object)
                _editValue = value
                Quadro.Image = TryCast(value, Image)
            End Set
        End Property
    End Class

End Namespace
