' Keeps the Catalog form above all non-topmost windows once it loads.
Option Explicit On
Public Class Catalog
    Private Sub Catalog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.TopMost = True
    End Sub
End Class
