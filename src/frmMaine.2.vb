Imports System
Imports System.Threading


Partial Public Class frmMaine
    Inherits System.Windows.Forms.Form

#Region " Private Data "

#End Region

#Region " Public Data "

#End Region

#Region " Private Methods "

#End Region

#Region " Public Methods "

#End Region

End Class
