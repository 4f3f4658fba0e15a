' An about dialog laid out by the designer, whose buy button opens a web page in the default
' browser.
Option Strict Off
Option Explicit On 
Imports System.ComponentModel
Imports System.Windows.Forms
Public Class frmAbout
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' The About menu handler hides this button unless the license is a trial.
    ''' </summary>
    Private Sub btnBuy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnBuy.Click
        System.Diagnostics.Process.Start("http://www.regnow.com/softsell/nph-softsell.cgi?item=PRODUCT_ID")
    End Sub
End Class
