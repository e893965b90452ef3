Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Friend Class Form_View2
    Inherits System.Windows.Forms.Form


End Class
