''' <summary>
''' A Windows Forms form whose constructor only builds its designer-defined controls through
''' InitializeComponent.
''' </summary>
Public Class frmCalculoAlocacao

   Inherits System.Windows.Forms.Form

   Public Sub New()
      InitializeComponent()
   End Sub

End Class
