Imports System.Math
Imports System.Web
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Net.Mail
Imports ChartFX.WinForms
Imports Html2Asp
Imports PellaRix.basic

Partial Public Class frmPellaRix
    Inherits System.Windows.Forms.Form



End Class
