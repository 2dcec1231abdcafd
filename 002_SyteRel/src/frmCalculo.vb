' Declares a form type derived from the Windows Forms Form, with Option Strict off so late-bound
' conversions compile.
Option Strict Off
Option Explicit On

Public Class frmCalculo

   Inherits System.Windows.Forms.Form
End Class
