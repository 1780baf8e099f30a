' Declares the class frmUserInput, which adds no members here.
Imports System.Data.SqlClient
Imports Infragistics.Win.Misc
Public Class frmUserInput

End Class
