Imports TatukGIS.NDK

Imports PelsaVex.Eventos
Imports PelsaVex.IO
Imports PelsaVex.Arrays
Imports PelsaVex.Geo


Partial Public Class frmPrincipal
	Inherits System.Windows.Forms.Form
#Region " Windows Form Designer generated code "
	
#End Region
	
End Class
