' Stand-in for Syncfusion XlsIO, which needs a paid licence and is not served. It holds only the
' members that fConvertFile2Xls calls and hands the real work on to ClosedXML.
Imports System.IO
Imports ClosedXML.Excel

Public Class ExcelEngine
	Implements IDisposable

	Public ReadOnly Property Excel As New ExcelApplication

	''' <summary>
	''' Releases every workbook that Excel.Workbooks.Add made.
	''' </summary>
	Public Sub Dispose() Implements IDisposable.Dispose
		Excel.Workbooks.Close()
	End Sub
End Class

Public Class ExcelApplication
	Public ReadOnly Property Workbooks As New ExcelWorkbooks
End Class

Public Class ExcelWorkbooks
	Private ReadOnly Added As New List(Of ExcelWorkbook)

	''' <summary>
	''' A new workbook with one empty worksheet.
	''' </summary>
	Public Function Add() As IWorkbook
		Dim Workbook As New ExcelWorkbook
		Added.Add(Workbook)
		Return Workbook
	End Function

	Friend Sub Close()
		For Each Workbook As ExcelWorkbook In Added
			Workbook.Close()
		Next
		Added.Clear()
	End Sub
End Class

Public Interface IWorkbook
	ReadOnly Property Worksheets(index As Integer) As IWorksheet
	Sub SaveAs(path As String)
End Interface

Public Interface IWorksheet
	ReadOnly Property Range(address As String) As ExcelRange
End Interface

Friend Class ExcelWorkbook
	Implements IWorkbook

	Private ReadOnly Book As New XLWorkbook

	Public Sub New()
		Book.AddWorksheet()
	End Sub

	''' <summary>
	''' Counted from 0.
	''' </summary>
	Public ReadOnly Property Worksheets(index As Integer) As IWorksheet Implements IWorkbook.Worksheets
		Get
			Return New ExcelWorksheet(Book.Worksheet(index + 1))
		End Get
	End Property

	''' <summary>
	''' Writes an xlsx workbook to the path as given, whatever its extension.
	''' </summary>
	Public Sub SaveAs(path As String) Implements IWorkbook.SaveAs
		Using Stream As FileStream = File.Create(path)
			Book.SaveAs(Stream)
		End Using
	End Sub

	Friend Sub Close()
		Book.Dispose()
	End Sub
End Class

Friend Class ExcelWorksheet
	Implements IWorksheet

	Private ReadOnly Sheet As IXLWorksheet

	Public Sub New(pSheet As IXLWorksheet)
		Sheet = pSheet
	End Sub

	''' <summary>
	''' An address such as "A1" or "AT2"; one that names no cell raises an error.
	''' </summary>
	Public ReadOnly Property Range(address As String) As ExcelRange Implements IWorksheet.Range
		Get
			Return New ExcelRange(Sheet.Cell(address))
		End Get
	End Property
End Class

Public Class ExcelRange
	Private ReadOnly Cell As IXLCell

	Friend Sub New(pCell As IXLCell)
		Cell = pCell
	End Sub

	''' <summary>
	''' Stored as text, never converted to a number or date. Nothing or "" leaves the cell empty.
	''' </summary>
	Public WriteOnly Property Text As String
		Set(value As String)
			If String.IsNullOrEmpty(value) Then
				Cell.Value = Blank.Value
			Else
				Cell.Value = value
			End If
		End Set
	End Property
End Class
