Imports System.ComponentModel
Imports System.Windows.Forms.AxHost
Imports Microsoft.Win32
Imports System.Net.Mail
Imports System.Data.OleDb


Namespace SER
Partial Public Class MainFrm
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

#End Region


End Class
End Namespace
