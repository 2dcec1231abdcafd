' A form holding a BackgroundWorker that the caller assigns; its stop button asks that worker to
' cancel.
Imports System.ComponentModel

Public Class frmCalculoEvol

   Inherits System.Windows.Forms.Form

   Public Sub New()
      InitializeComponent()
   End Sub

   Public Property bgWorker() As BackgroundWorker

   Private Sub botParar_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles botParar.Click

      ' Only requests cancellation; bgWorker must be assigned and support cancellation, and the
      ' worker itself must check CancellationPending to stop.
      bgWorker.CancelAsync()

   End Sub

End Class
