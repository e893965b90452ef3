Imports System.ComponentModel
Imports System.Security.Cryptography
Imports System.Web.UI
Imports Microsoft.Web.WebView2.Core
Imports Microsoft.Web.WebView2.WinForms
Imports FarPoint
Imports FarPoint.Win.Spread.CellType
Imports Microsoft.Web.WebView2
Imports FarPoint.Win
Imports FarPoint.Win.Spread
Imports FarPoint.Win.Spread.Model
Imports Microsoft.VisualBasic.FileIO

Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.Web.Script.Serialization
Imports System.ServiceProcess
Imports System.Data.SqlClient
Imports System.Object

Imports System.Web.UI.WebControls.Expressions
Imports System.Web


Imports GrapeCity.Spreadsheet
Imports GrapeCity.Spreadsheet.Data
Imports GrapeCity.Spreadsheet.FilterAndSort
Imports GrapeCity.Spreadsheet.Drawing
Imports System.Web.Script.Services
Imports System.Net.Mail

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form_1Start
    Inherits System.Windows.Forms.Form

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declares the form's child controls as Friend WithEvents fields, then adds private fields for
    ''' an integer counter, a string and two FarPoint Spread cell ranges. Because each control field
    ''' is WithEvents, a method in the class that names it in a Handles clause is attached to that
    ''' control's events when the field is assigned. It is detached again when the field is
    ''' reassigned or set to Nothing.
    ''' </summary>
    Friend WithEvents h7 As System.Windows.Forms.LinkLabel
    Friend WithEvents h5 As System.Windows.Forms.LinkLabel
    Friend WithEvents h3 As System.Windows.Forms.LinkLabel
    Friend WithEvents h4 As System.Windows.Forms.LinkLabel
    Friend WithEvents h6 As System.Windows.Forms.LinkLabel
    Friend WithEvents h2 As System.Windows.Forms.LinkLabel
    Friend WithEvents h1 As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' A Panel is a container, so controls added to its Controls collection are moved, hidden and
    ''' disposed with it, and their Location is measured from the panel rather than the form.
    ''' </summary>
    Friend WithEvents cPanel As System.Windows.Forms.Panel
    Friend WithEvents C5 As System.Windows.Forms.LinkLabel
    Friend WithEvents C3 As System.Windows.Forms.LinkLabel
    Friend WithEvents C4 As System.Windows.Forms.LinkLabel
    Friend WithEvents C2 As System.Windows.Forms.LinkLabel
    Friend WithEvents C1 As System.Windows.Forms.LinkLabel
    ''' <summary>
    ''' Friend lets any code in the same assembly reach these controls, not only this form, so
    ''' renaming or removing one can affect code outside the class.
    ''' </summary>
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents ComboBox3 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Visual Basic identifiers ignore case, so a new member named S, Hit or H1 would collide with
    ''' an existing field even though the casing differs.
    ''' </summary>
    Friend WithEvents S20 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents s40 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label



    ' ////////////////////// 웹뷰 관련 설정

    ''' <summary>
    ''' At class level, Dim declares a Private field, the same as Private would. hit starts at 0 and
    ''' s starts as Nothing.
    ''' </summary>
    Dim hit As Integer

    Dim s As String

    ''' <summary>
    ''' Both cell ranges are Nothing until something assigns them. Code that reads _range or
    ''' _currentSelection must test for Nothing first.
    ''' </summary>
    Private _range As FarPoint.Win.Spread.Model.CellRange

    Private _currentSelection As FarPoint.Win.Spread.Model.CellRange

    '////////////////////////////////////////////////////////////////////////////////데이터처리관련 

End Class
