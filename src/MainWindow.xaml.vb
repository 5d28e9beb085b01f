' Converts a QIF file, read line by line, into either a tab-delimited text file or a spreadsheet
' workbook built with Syncfusion XlsIO. The input path, output path, format choice and a maximum
' split count from 1 to 100 are all entered in this WPF window. btnConvert_Click validates those
' inputs and then calls fConvertFile or fConvertFile2Xls. Both converters sort each line by its
' one-letter code, or by two letters after an X, into local fields and split arrays, and write one
' output row when a ^ line ends the record. The split count N read from txtMaxSplitsNum sets the
' array sizes and the number of four-column split groups in the headers, so the fixed columns
' after the splits line up. fExcelColumnName turns column numbers into letter references for the
' workbook path, while the other handlers restyle borders, filter keys and show help dialogs.
Imports System
Imports System.IO
Imports System.Windows
Imports System.Windows.Controls
Imports System.Windows.Media
Imports System.Windows.Shapes
Imports Microsoft.Win32
Imports System.Diagnostics
Imports Syncfusion.XlsIO

''' <summary>
''' Interaction logic for MainWindow.xaml
''' </summary>
Public Class MainWindow
	''' <summary>
	''' Caption shown on most message boxes in this window; it is assigned when the window loads.
	''' </summary>
	Public vAppTitle As String

	Private Sub btnClose_Click(sender As Object, e As RoutedEventArgs) Handles btnClose.Click
		'This procedure just exits and closes the application
		'Clicked Exit button: exit application
		Me.Close()
	End Sub

	''' <summary>
	''' Fills a new modal frmHelp instance with the About text, its title and its button caption,
	''' then waits in ShowDialog until that dialog closes; mnuAbout_Click routes here too.
	''' </summary>
	Private Sub btnAbout_Click(sender As Object, e As RoutedEventArgs) Handles btnAbout.Click
		Dim Msg
		Dim frmHelp As New frmHelp

		' Lines of the message are separated by vbCr alone, and blank lines come from two vbCr in
		' a row.
		Msg = "QIF Converter v. 1.3.0" + vbCr + vbCr + _
			  "Copyright © 2005-2018 by Jane Doe" + vbCr + vbCr + _
			  "This program converts a QIF file exported, for example, from Microsoft Money to a TAB delimited text file readable by any spreadsheet program or, now, even directly in the Excel format xlsx." + vbCr + _
			  "If you have any comments or queries please visit my website:" + vbCr + vbCr + _
			  "https://www.authorsite.example" + vbCr + vbCr + _
			  "You can use this program freely and distribute it as is but not for profit." + vbCr + _
			  "If you would like to contact me, you can do so by visiting the following page:" + vbCr + _
			  "https://www.authorsite.example/contact"
		frmHelp.btnGoToWebsite.Content = "Go to authorsite.example" + vbCr + " contact page"
		frmHelp.Title = "About QIF Coverter"
		frmHelp.txtHelpMessage.Text = Msg
		frmHelp.ShowDialog()
	End Sub

	''' <summary>
	''' The import box changes only when the dialog returns True; Cancel or closing the dialog
	''' returns False and leaves the current text as it was.
	''' </summary>
	Private Sub btnBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnBrowse.Click
		'Procedure: btnBrowse_Click
		'Purpose: Browse to get source file name
		Dim dlg As New Microsoft.Win32.OpenFileDialog()
		'Set dialog box filters
		dlg.DefaultExt = ".qif" 'Default file extension
		' Filter pairs are label then pattern, separated by pipes; with the default FilterIndex
		' the first pair, .qif files, is preselected.
		dlg.Filter = "Qif files (.qif)|*.qif|Text documents (.txt)|*.txt|All files (.*)|*.*"
		'Display OpenFileDialog by calling ShowDialog method 
		Dim result? As Boolean = dlg.ShowDialog()

		'Get the selected file name
		If result = True Then
			' Only the path is stored here; the file is opened later, when a conversion runs.
			txtQifFileToImport.Text = dlg.FileName
		End If
	End Sub

	''' <summary>
	''' Validates in two stages: the three required inputs are all checked before any message, so
	''' every missing one turns red together, then the split count is checked on its own; a
	''' conversion starts only when both stages pass.
	''' </summary>
	Private Sub btnConvert_Click(sender As Object, e As RoutedEventArgs) Handles btnConvert.Click
		Dim MsgFlag As Boolean = False
		' Red marks a missing input and light gray (220,220,220) restores the normal border; the
		' same gray is used by the LostFocus handlers below.
		Dim RedBrush As New SolidColorBrush(Color.FromRgb(255, 0, 0))
		Dim GrayBrush As New SolidColorBrush(Color.FromRgb(220, 220, 220))

		'Check out that mandatory fields for conversion are filled
		If Trim(txtQifFileToImport.Text) = "" Then
			txtQifFileToImport.BorderBrush = RedBrush
			MsgFlag = True
		Else
			txtQifFileToImport.BorderBrush = GrayBrush
		End If
		If Trim(txtExpFileName.Text) = "" Then
			txtExpFileName.BorderBrush = RedBrush
			MsgFlag = True
		Else
			txtExpFileName.BorderBrush = GrayBrush
		End If
		' Both radio buttons unchecked means no export format was chosen, so the options group is
		' marked red.
		If Not rdbTabbedText.IsChecked And Not rdbXls.IsChecked Then
			grpbExportOptions.BorderBrush = RedBrush
			MsgFlag = True
		Else
			grpbExportOptions.BorderBrush = GrayBrush
		End If
		If MsgFlag Then
			Msgbox("Please specify the missing fields marked in red.", MsgBoxStyle.OkOnly, vAppTitle)
			Exit Sub
		End If
		' IsNumeric runs first because Val returns 0 for text that does not start with a number,
		' which would turn a typing slip into the range warning instead.
		If IsNumeric(txtMaxSplitsNum.Text) = False Then
			Msgbox("Warning! Only numeric values between 1 and 100 are accepted.", MsgBoxStyle.Critical, vAppTitle)
			txtMaxSplitsNum.Focus()
			Exit Sub
		End If
		' The 1 to 100 bound sizes the split arrays and the column count; at N=100 the workbook's
		' last column is 4*100+27 = 427, which fExcelColumnName still maps.
		If Val(txtMaxSplitsNum.Text) < 1 Or Val(txtMaxSplitsNum.Text) > 100 Then
			Msgbox("Warning! Only numeric values between 1 and 100 are accepted.", MsgBoxStyle.Critical, vAppTitle)
			txtMaxSplitsNum.Focus()
			Exit Sub
		End If
		' Any state other than rdbTabbedText checked goes to the workbook path; the check above
		' has already made sure one of the two is checked.
		If rdbTabbedText.IsChecked Then
			Call fConvertFile()
		Else
			Call fConvertFile2Xls()
		End If
	End Sub

	Private Sub mnuExit_Click(sender As Object, e As RoutedEventArgs) Handles mnuExit.Click
		'This procedure just exits and closes the application
		'Clicked Exit menu item: exit application
		Me.Close()
	End Sub

	Private Sub mnuAbout_Click(sender As Object, e As RoutedEventArgs) Handles mnuAbout.Click
		' Passes its own sender and event data straight through, so the About dialog is identical
		' from menu and button.
		Call btnAbout_Click(sender, e)
	End Sub

	''' <summary>
	''' Lets the user pick or type the output path; the save dialog only returns a name and writes
	''' nothing.
	''' </summary>
	Private Sub btnExpFileBrowse_Click(sender As Object, e As RoutedEventArgs) Handles btnExpFileBrowse.Click
		'Procedure: btnExpFileBrowse_Click
		'Purpose: Browse to get target file name
		Dim dlg As New Microsoft.Win32.SaveFileDialog()
		'Set dialog box filters
		dlg.DefaultExt = ".*" 'Default file extension
		dlg.Filter = "All files (.*)|*.*"
		'Display SaveFileDialog by calling ShowDialog method 
		Dim result? As Boolean = dlg.ShowDialog()
		'Get the selected file name
		If result = True Then
			' Only True from ShowDialog updates the box; the conversion later creates or
			' overwrites this file.
			txtExpFileName.Text = dlg.FileName
		End If
	End Sub

	''' <summary>
	''' Gives vAppTitle its value; message boxes shown before this runs get no caption from it.
	''' </summary>
	Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
		vAppTitle = "QIF Coverter"
	End Sub


	''' <summary>
	''' Only clears the red marker once the box has text; turning a border red is left to
	''' btnConvert_Click.
	''' </summary>
	Private Sub txtQifFileToImport_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtQifFileToImport.LostFocus
		Dim GrayBrush As New SolidColorBrush(Color.FromRgb(220, 220, 220))

		If Trim(txtQifFileToImport.Text) <> "" Then
			txtQifFileToImport.BorderBrush = GrayBrush
		End If
	End Sub

	''' <summary>
	''' Same rule as the import box, applied to the output path.
	''' </summary>
	Private Sub txtExpFileName_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtExpFileName.LostFocus
		Dim GrayBrush As New SolidColorBrush(Color.FromRgb(220, 220, 220))

		If Trim(txtExpFileName.Text) <> "" Then
			txtExpFileName.BorderBrush = GrayBrush
		End If
	End Sub

	Private Sub grpbExportOptions_LostFocus(sender As Object, e As RoutedEventArgs) Handles grpbExportOptions.LostFocus
		Dim GrayBrush As New SolidColorBrush(Color.FromRgb(220, 220, 220))

		' IsChecked is a nullable Boolean, so each side compares with True, and a Nothing value
		' counts as unchecked.
		If rdbTabbedText.IsChecked = True Or rdbXls.IsChecked = True Then
			grpbExportOptions.BorderBrush = GrayBrush
		End If
	End Sub

	''' <summary>
	''' Reads the QIF file one line at a time and keeps the current record's fields in locals until
	''' a ^ line. At that point the record is printed as one tab-separated line and every local is
	''' cleared for the next record. No value is assigned to the result, so it stays at the Integer
	''' default and the caller ignores it.
	''' </summary>
	Function fConvertFile() As Integer
		'Converts a QIF file to a TAB delimited file.
		Dim cntr As Long
		' fnum is the input file number and Rec the output file number; fRec does double duty,
		' first as the header loop counter and later as the count of completed splits in the
		' current record.
		Dim fnum As Integer, fRec As Long, Rec As Integer
		Dim sBuf As String, hBuf As String, hTemp As String, secTrans As String
		Dim CRLF As String, TB As String
		Dim QIFDate As String, amount As String, category As String, memo As String, clearedStatus As String, checkNum As String
		Dim payee As String, payeeAddr As String, bizExpReimb As String, invAction As String
		Dim securityName As String, price As String, quantity As String, comm As String, amountTrf As String
		Dim budgAmount As String, shipToAddr As String, invoiceTrnsType As String, invoiceDueDate As String, taxAcct As String
		Dim taxRate As String, taxAmt As String, lineItemDesc As String, lineItemCatName As String, lineItemQty As String
		Dim lineItemPricePerUnit As String, lineItemTaxableFlag As String
		' An upper bound of N gives N+1 slots, indexes 0 to N; completed splits fill 0 to N-1, so
		' with N=3 the data goes in slots 0, 1 and 2.
		Dim SplitCat(Val(txtMaxSplitsNum.Text)) As String, SplitAmount(Val(txtMaxSplitsNum.Text)) As String
		Dim SplitMemo(Val(txtMaxSplitsNum.Text)) As String, SplitPercent(Val(txtMaxSplitsNum.Text)) As String
		Dim areThereSplits As Boolean
		' Any run-time error, such as a missing input file, jumps to Err_fConvertFile, which
		' closes the files and shows the error text.
		On Error GoTo Err_fConvertFile

		' CRLF holds only a carriage return and appears only inside message boxes, never in the
		' output file.
		CRLF = vbCr
		TB = vbTab
		' Stops before any file is opened when the import path is blank.
		If Trim(Me.txtQifFileToImport.Text) = "" Then
			Msgbox("Please enter the full path of the file you want to convert in the 'File .QIF To Import' box.", MsgBoxStyle.OkOnly, "QIF Coverter")
			Exit Function
		End If

		'Open input and output files.
		fnum = FreeFile()
		FileOpen(fnum, Me.txtQifFileToImport.Text, OpenMode.Input)
		' FreeFile is called again only after the first FileOpen, because it returns the lowest
		' unused number; two calls before opening would hand out the same number twice.
		Rec = FreeFile()
		' OpenMode.Output creates the file or replaces whatever it held.
		FileOpen(Rec, Me.txtExpFileName.Text, OpenMode.Output)
		'Print headers for output file.
		Print(Rec, "Date" & TB & "Amount of the item" & TB & "Category or Transfer" & TB & "Memo" & TB & "Cleared Status" & TB)
		For fRec = 1 To Val(Me.txtMaxSplitsNum.Text)
			Print(Rec, "Split_Cat_" & Trim(Str(fRec)) & TB & "Split_Memo_" & Trim(Str(fRec)) & TB & "Split_Amount_" & Trim(Str(fRec)) & TB & "Split_Percent_" & Trim(Str(fRec)) & TB)
		Next
		Print(Rec, "Number of the check" & TB & "Payee" & TB & "Address of Payee" & TB & "Reimbursable business expense" & TB & "Investment Action" & TB & "Security name" & TB & "Price" & TB & "Quantity of shares" & TB & "Commission cost" & TB & "Amount transferred" & TB & "Budgeted amount" & TB & "Ship-to address" & TB & "Invoice transaction type" & TB & "Invoice due date" & TB & "Tax account" & TB & "Tax rate" & TB & "Tax amount" & TB & "Line item description" & TB & "Line item category name" & TB & "Line item quantity" & TB & "Line item price per unit" & TB & "Line item taxable flag")
		PrintLine(Rec, "")
		' The For loop above leaves fRec at N+1, so it has to be reset before it counts splits.
		fRec = 0
		areThereSplits = False

		' EOF is tested before each LineInput, so the loop ends exactly after the last line has
		' been read.
		Do While Not EOF(fnum) 'Loop until end of file.
			sBuf = LineInput(fnum) 'read in a line of input
			' Lines starting with X are keyed on their first two characters, such as XA or X#, and
			' all other lines on their first character, so D12/31 goes to Case D.
			Select Case If(Strings.Left(sBuf, 1) = "X", Strings.Left(sBuf, 2), Strings.Left(sBuf, 1))
				Case "D"
					' hTemp is the separator used to rejoin the pieces: a slash whenever the text
					' contains one, otherwise a dash.
					hBuf = Mid(sBuf, 2)
					If InStr(hBuf, "/") > 0 Then
						hTemp = "/"
					Else
						hTemp = "-"
					End If
					If InStr(hBuf, "'") > 0 Then
						'field in the form <month>"'"<day>
						secTrans = Mid(hBuf, InStrRev(hBuf, "'") + 1)
						' Example: D1/15'2018 gives hBuf 1/15'2018, the part after the last
						' apostrophe is 2018, and the two parts are joined with / into 1/15/2018.
						QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "'") - 1) & hTemp & secTrans
					Else
						' Splits at the last space: D1/15 18 gives 1/15/18 because the left part
						' contains a separator, while D10:30 1/15/18 has no separator on the left
						' and stays 10:30 1/15/18.
						If InStrRev(hBuf, " ") > 0 Then
							'field in the form <date> <time> or <time> <date>
							secTrans = Mid(hBuf, InStrRev(hBuf, " ") + 1)
							QIFDate = Strings.Left(hBuf, InStrRev(hBuf, " ") - 1)
							If InStr(QIFDate, "/") > 0 Or InStr(QIFDate, "-") > 0 Then
								'field in the form <time_in12hrs> <date>
								QIFDate = QIFDate & hTemp & secTrans
							Else
								'field in the form <date> <time_in12hrs>
								QIFDate = QIFDate & " " & secTrans
							End If
						Else
							' With no apostrophe or space, the text is cut at its last separator
							' and rejoined with hTemp, which is that same separator, so 1/2018
							' comes out as 1/2018.
							If InStrRev(hBuf, "/") > 0 Then
								'field in the form <month>"/"<year>
								secTrans = Mid(hBuf, InStrRev(hBuf, "/") + 1)
								QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "/") - 1) & hTemp & secTrans
							Else
								If InStrRev(hBuf, "-") > 0 Then
									'field in the form <month>"-"<year>
									secTrans = Mid(hBuf, InStrRev(hBuf, "-") + 1)
									QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "-") - 1) & hTemp & secTrans
								Else
									' Text containing none of apostrophe, space, slash or dash is
									' passed through as read.
									QIFDate = hBuf
								End If
							End If
						End If
					End If
				Case "C"
					clearedStatus = Mid(sBuf, 2)
					' Decoding happens only when chkDecodeFields is checked; otherwise the raw
					' status text is written.
					If Me.chkDecodeFields.IsChecked Then
						Select Case UCase(Trim(clearedStatus))
							Case "*", "C"
								clearedStatus = "cleared"
							Case "X", "R"
								clearedStatus = "reconciled"
							' Any other value, including a blank status, becomes not cleared; a
							' record with no C line at all keeps an empty status.
							Case Else
								clearedStatus = "not cleared"
						End Select
					End If
				Case "M"
					memo = Mid(sBuf, 2)
				Case "P"
					payee = Mid(sBuf, 2)
				' T and U both set amount, so when a record has both, whichever line comes later
				' wins.
				Case "T", "U"
					amount = Mid(sBuf, 2)
				Case "L"
					category = Mid(sBuf, 2)
				' A split is assembled from S, E and % lines stored at index fRec and only counts
				' once its $ line arrives and advances fRec; lines for splits past N are dropped,
				' but areThereSplits is still set.
				Case "S"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitCat(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "E"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitMemo(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "%"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitPercent(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "$"
					' Example with N=2: the sequence S,$,S,$,S,$ fills slots 0 and 1, leaves fRec
					' at 2, and the third split's lines all fail this test.
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitAmount(fRec) = Mid(sBuf, 2)
						fRec = fRec + 1
					End If
					areThereSplits = True
				Case "N"
					checkNum = Mid(sBuf, 2)
				Case "A"
					payeeAddr = Mid(sBuf, 2)
				Case "F"
					bizExpReimb = Mid(sBuf, 2)
					' An F line with nothing after the letter is recorded as Yes.
					If Trim(bizExpReimb) = "" Then
						bizExpReimb = "Yes"
					End If
				Case "Y"
					securityName = Mid(sBuf, 2)
				Case "I"
					price = Mid(sBuf, 2)
				Case "Q"
					quantity = Mid(sBuf, 2)
				Case "O"
					comm = Mid(sBuf, 2)
				Case "B"
					budgAmount = Mid(sBuf, 2)
				Case "XA"
					shipToAddr = Mid(sBuf, 3)
				Case "XI"
					'invoice transaction or bill payment
					invoiceTrnsType = Mid(sBuf, 3)
					' With decoding on, codes 1 and 3 are renamed and any other code is kept as
					' read.
					If Me.chkDecodeFields.IsChecked Then
						Select Case UCase(Trim(invoiceTrnsType))
							Case "1"
								invoiceTrnsType = "invoice"
							Case "3"
								invoiceTrnsType = "payment"
						End Select
					End If
				Case "XE"
					invoiceDueDate = Mid(sBuf, 3)
				Case "XC"
					taxAcct = Mid(sBuf, 3)
				Case "XR"
					taxRate = Mid(sBuf, 3)
				Case "XT"
					taxAmt = Mid(sBuf, 3)
				Case "XS"
					lineItemDesc = Mid(sBuf, 3)
				Case "XN"
					lineItemCatName = Mid(sBuf, 3)
				Case "X#"
					lineItemQty = Mid(sBuf, 3)
				Case "X$"
					lineItemPricePerUnit = Mid(sBuf, 3)
				Case "XF"
					lineItemTaxableFlag = Mid(sBuf, 3)
				' Lines starting with ! are accepted and produce no output.
				Case "!"
				Case "^"
					' A ^ line ends a record; its fields are printed in the same order as the
					' header columns.
					Print(Rec, QIFDate & TB & amount & TB & category & TB & memo & TB & clearedStatus & TB)
					' cntr starts at 0 so that, when the record has no splits, the padding loop
					' below writes all N empty groups.
					cntr = 0
					If areThereSplits Then
						' On exit this loop leaves cntr equal to fRec, the number of groups just
						' printed.
						For cntr = 0 To fRec - 1
							Print(Rec, SplitCat(cntr) & TB & SplitMemo(cntr) & TB & SplitAmount(cntr) & TB & SplitPercent(cntr) & TB)
						Next
						'Re-initializes for new record
						fRec = 0
						areThereSplits = False
					End If
					' Pads with empty four-column groups up to N so every line has the same
					' layout; with N=3 and one split, two empty groups follow it.
					If cntr < Val(Me.txtMaxSplitsNum.Text) Then
						Do While cntr < Val(Me.txtMaxSplitsNum.Text)
							Print(Rec, "" & TB & "" & TB & "" & TB & "" & TB)
							cntr = cntr + 1
						Loop
					End If
					Print(Rec, checkNum & TB & payee & TB & payeeAddr & TB & bizExpReimb & TB & invAction & TB & securityName & TB & price & TB & quantity & TB & comm & TB & amountTrf & TB & budgAmount & TB & shipToAddr & TB & invoiceTrnsType & TB & invoiceDueDate & TB & taxAcct & TB & taxRate & TB & taxAmt & TB & lineItemDesc & TB & lineItemCatName & TB & lineItemQty & TB & lineItemPricePerUnit & TB & lineItemTaxableFlag)
					PrintLine(Rec, "") 'terminate QIF record with a CRLF
					' Clears all N slots, not only the used ones, so a later record that omits E
					' or % for a split does not carry over the previous record's values.
					For cntr = 0 To Val(Me.txtMaxSplitsNum.Text) - 1
						SplitCat(cntr) = ""
						SplitMemo(cntr) = ""
						SplitAmount(cntr) = ""
						SplitPercent(cntr) = ""
					Next
					'Re-initializes for new record
					QIFDate = ""
					amount = ""
					category = ""
					memo = ""
					clearedStatus = ""
					checkNum = ""
					payee = ""
					payeeAddr = ""
					bizExpReimb = ""
					invAction = ""
					securityName = ""
					price = ""
					quantity = ""
					comm = ""
					amountTrf = ""
					budgAmount = ""
					shipToAddr = ""
					invoiceTrnsType = ""
					invoiceDueDate = ""
					taxAcct = ""
					taxRate = ""
					taxAmt = ""
					lineItemDesc = ""
					lineItemCatName = ""
					lineItemQty = ""
					lineItemPricePerUnit = ""
					lineItemTaxableFlag = ""
				Case Else
					' Shows one message per unrecognised line and then keeps reading; a blank line
					' also lands here, since its first character is empty.
					MsgBox("Error: line not recognized." & CRLF & CRLF & "sBuf = " & sBuf, MsgBoxStyle.Critical, vAppTitle)
			End Select
		Loop
		' One FileClose call closes both file numbers.
		FileClose(fnum, Rec)
		Msgbox("The converted file is:" & CRLF & CRLF & txtExpFileName.Text, MsgBoxStyle.Information, vAppTitle)
		' Asks the system to open the finished output file once the user dismisses the message.
		Process.Start(txtExpFileName.Text)
Exit_fConvertFile:
		Exit Function
Err_fConvertFile:
		' Closes what was opened, reports the error, then leaves through the shared exit label.
		FileClose(fnum, Rec)
		MsgBox(Err.Description, MsgBoxStyle.Critical, vAppTitle)
		GoTo Exit_fConvertFile
	End Function

	''' <summary>
	''' Uses the same parsing as fConvertFile, but each record becomes one worksheet row written
	''' through XlsIO. The workbook is saved to disk only after the whole input has been read. As in
	''' fConvertFile, no result value is assigned.
	''' </summary>
	Function fConvertFile2Xls() As Integer
		'Converts a QIF file to an Excel file.
		Dim cntr As Long
		Dim fnum As Integer, fRec As Long
		Dim sBuf As String, hBuf As String, hTemp As String, secTrans As String
		Dim QIFDate As String, amount As String, category As String, memo As String, clearedStatus As String, checkNum As String
		Dim payee As String, payeeAddr As String, bizExpReimb As String, invAction As String
		Dim securityName As String, price As String, quantity As String, comm As String, amountTrf As String
		Dim budgAmount As String, shipToAddr As String, invoiceTrnsType As String, invoiceDueDate As String, taxAcct As String
		Dim taxRate As String, taxAmt As String, lineItemDesc As String, lineItemCatName As String, lineItemQty As String
		Dim lineItemPricePerUnit As String, lineItemTaxableFlag As String
		Dim SplitCat(Val(txtMaxSplitsNum.Text)) As String, SplitAmount(Val(txtMaxSplitsNum.Text)) As String
		Dim SplitMemo(Val(txtMaxSplitsNum.Text)) As String, SplitPercent(Val(txtMaxSplitsNum.Text)) As String
		Dim areThereSplits As Boolean, CRLF As String
		' Errors jump to Err_fConvertFile2Xls, which closes the input and then goes to the exit
		' label that disposes the engine.
		On Error GoTo Err_fConvertFile2Xls

		CRLF = vbCr
		If Trim(Me.txtQifFileToImport.Text) = "" Then
			Msgbox("Please enter the full path of the file you want to convert in the 'File .QIF To Import' box.", MsgBoxStyle.OkOnly, "QIF Coverter")
			Exit Function
		End If

		'Open input file.
		fnum = FreeFile()
		' Only the input is opened by file number; the output is built in memory as a workbook.
		FileOpen(fnum, Me.txtQifFileToImport.Text, OpenMode.Input)
		Dim workbook As IWorkbook
		' The ExcelEngine owns the workbook and is disposed at Exit_fConvertFile2Xls on both the
		' normal and the error path.
		Dim excelEngine As ExcelEngine = New ExcelEngine()
		Dim worksheet As IWorksheet
		Dim fXlsRow As Long, fXlsCol As Long
		workbook = excelEngine.Excel.Workbooks.Add()
		' Worksheets(0) is the first sheet of the newly added workbook, and every cell is written
		' there.
		worksheet = workbook.Worksheets(0)
		'Print headers for output file.
		fXlsCol = 1
		' Cells are addressed as column letters plus row number, so column 1 on row 1 becomes A1.
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Date"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Amount of the item"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Category or Transfer"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Memo"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Cleared Status"
		' Each pass writes four adjacent headers at fXlsCol+fRec and advances fXlsCol by three, so
		' pass k starts at column 4k+2; with N=2 the groups sit in columns 6-9 and 10-13.
		For fRec = 1 To Val(Me.txtMaxSplitsNum.Text)
			worksheet.Range(fExcelColumnName(fXlsCol + fRec) & "1").Text = "Split_Cat_" & Trim(Str(fRec))
			fXlsCol = fXlsCol + 1
			worksheet.Range(fExcelColumnName(fXlsCol + fRec) & "1").Text = "Split_Memo_" & Trim(Str(fRec))
			fXlsCol = fXlsCol + 1
			worksheet.Range(fExcelColumnName(fXlsCol + fRec) & "1").Text = "Split_Amount_" & Trim(Str(fRec))
			fXlsCol = fXlsCol + 1
			worksheet.Range(fExcelColumnName(fXlsCol + fRec) & "1").Text = "Split_Percent_" & Trim(Str(fRec))
		Next
		' After the loop fRec is N+1 and fXlsCol is 5+3N, so this sum is 4N+6, the first column
		' after the splits; N=2 gives 14.
		fXlsCol = fXlsCol + fRec
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Number of the check"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Payee"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Address of Payee"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Reimbursable business expense"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Investment Action"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Security name"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Price"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Quantity of shares"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Commission cost"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Amount transferred"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Budgeted amount"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Ship-to address"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Invoice transaction type"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Invoice due date"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Tax account"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Tax rate"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Tax amount"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Line item description"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Line item category name"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Line item quantity"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Line item price per unit"
		fXlsCol = fXlsCol + 1
		worksheet.Range(fExcelColumnName(fXlsCol) & "1").Text = "Line item taxable flag"
		fXlsCol = fXlsCol + 1

		' Row 1 holds the headers, so records start on row 2.
		fXlsRow = 2
		fRec = 0
		areThereSplits = False

		Do While Not EOF(fnum) 'Loop until end of file.
			sBuf = LineInput(fnum) 'read in a line of input
			Select Case If(Strings.Left(sBuf, 1) = "X", Strings.Left(sBuf, 2), Strings.Left(sBuf, 1))
				Case "D"
					' Date handling matches fConvertFile step for step.
					hBuf = Mid(sBuf, 2)
					If InStr(hBuf, "/") > 0 Then
						hTemp = "/"
					Else
						hTemp = "-"
					End If
					If InStr(hBuf, "'") > 0 Then
						'field in the form <month>"'"<day>
						secTrans = Mid(hBuf, InStrRev(hBuf, "'") + 1)
						QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "'") - 1) & hTemp & secTrans
					Else
						If InStrRev(hBuf, " ") > 0 Then
							'field in the form <date> <time> or <time> <date>
							secTrans = Mid(hBuf, InStrRev(hBuf, " ") + 1)
							QIFDate = Strings.Left(hBuf, InStrRev(hBuf, " ") - 1)
							If InStr(QIFDate, "/") > 0 Or InStr(QIFDate, "-") > 0 Then
								'field in the form <time_in12hrs> <date>
								QIFDate = QIFDate & hTemp & secTrans
							Else
								'field in the form <date> <time_in12hrs>
								QIFDate = QIFDate & " " & secTrans
							End If
						Else
							If InStrRev(hBuf, "/") > 0 Then
								'field in the form <month>"/"<year>
								secTrans = Mid(hBuf, InStrRev(hBuf, "/") + 1)
								QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "/") - 1) & hTemp & secTrans
							Else
								If InStrRev(hBuf, "-") > 0 Then
									'field in the form <month>"-"<year>
									secTrans = Mid(hBuf, InStrRev(hBuf, "-") + 1)
									QIFDate = Strings.Left(hBuf, InStrRev(hBuf, "-") - 1) & hTemp & secTrans
								Else
									QIFDate = hBuf
								End If
							End If
						End If
					End If
				Case "C"
					clearedStatus = Mid(sBuf, 2)
					If Me.chkDecodeFields.IsChecked Then
						Select Case UCase(Trim(clearedStatus))
							Case "*", "C"
								clearedStatus = "cleared"
							Case "X", "R"
								clearedStatus = "reconciled"
							Case Else
								clearedStatus = "not cleared"
						End Select
					End If
				Case "M"
					memo = Mid(sBuf, 2)
				Case "P"
					payee = Mid(sBuf, 2)
				Case "T", "U"
					amount = Mid(sBuf, 2)
				Case "L"
					category = Mid(sBuf, 2)
				Case "S"
					' Split slots follow the same S, E, %, $ order and limit as in fConvertFile.
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitCat(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "E"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitMemo(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "%"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitPercent(fRec) = Mid(sBuf, 2)
					End If
					areThereSplits = True
				Case "$"
					If fRec < Val(Me.txtMaxSplitsNum.Text) Then
						SplitAmount(fRec) = Mid(sBuf, 2)
						fRec = fRec + 1
					End If
					areThereSplits = True
				Case "N"
					checkNum = Mid(sBuf, 2)
				Case "A"
					payeeAddr = Mid(sBuf, 2)
				Case "F"
					bizExpReimb = Mid(sBuf, 2)
					If Trim(bizExpReimb) = "" Then
						bizExpReimb = "Yes"
					End If
				Case "Y"
					securityName = Mid(sBuf, 2)
				Case "I"
					price = Mid(sBuf, 2)
				Case "Q"
					quantity = Mid(sBuf, 2)
				Case "O"
					comm = Mid(sBuf, 2)
				Case "B"
					budgAmount = Mid(sBuf, 2)
				Case "XA"
					shipToAddr = Mid(sBuf, 3)
				Case "XI"
					'invoice transaction or bill payment
					invoiceTrnsType = Mid(sBuf, 3)
					If Me.chkDecodeFields.IsChecked Then
						Select Case UCase(Trim(invoiceTrnsType))
							Case "1"
								invoiceTrnsType = "invoice"
							Case "3"
								invoiceTrnsType = "payment"
						End Select
					End If
				Case "XE"
					invoiceDueDate = Mid(sBuf, 3)
				Case "XC"
					taxAcct = Mid(sBuf, 3)
				Case "XR"
					taxRate = Mid(sBuf, 3)
				Case "XT"
					taxAmt = Mid(sBuf, 3)
				Case "XS"
					lineItemDesc = Mid(sBuf, 3)
				Case "XN"
					lineItemCatName = Mid(sBuf, 3)
				Case "X#"
					lineItemQty = Mid(sBuf, 3)
				Case "X$"
					lineItemPricePerUnit = Mid(sBuf, 3)
				Case "XF"
					lineItemTaxableFlag = Mid(sBuf, 3)
				Case "!"
				Case "^"
					fXlsCol = 1
					' Values go in through Text, so dates and amounts are stored as text cells,
					' just as they were read.
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = QIFDate
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = amount
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = category
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = memo
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = clearedStatus
					fXlsCol = fXlsCol + 1
					If areThereSplits Then
						' Column stepping mirrors the header loop, so zero-based split k lands at
						' column 4k+6; the loop runs through index fRec, and that last pass writes
						' any S, E or % given after the final $ line, or blanks.
						For cntr = 0 To fRec
							worksheet.Range(fExcelColumnName(fXlsCol + cntr) & fXlsRow).Text = SplitCat(cntr)
							fXlsCol = fXlsCol + 1
							worksheet.Range(fExcelColumnName(fXlsCol + cntr) & fXlsRow).Text = SplitMemo(cntr)
							fXlsCol = fXlsCol + 1
							worksheet.Range(fExcelColumnName(fXlsCol + cntr) & fXlsRow).Text = SplitAmount(cntr)
							fXlsCol = fXlsCol + 1
							worksheet.Range(fExcelColumnName(fXlsCol + cntr) & fXlsRow).Text = SplitPercent(cntr)
						Next
						'Re-initializes for new record
						fRec = 0
						areThereSplits = False
					End If

					' Restarts at 4N+6 whatever the split loop did, so the trailing fields always
					' sit under their headers; when fRec equals N, the extra split pass wrote
					' blanks into these columns first and the values below replace them.
					fXlsCol = Val(Me.txtMaxSplitsNum.Text) * 4 + 6
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = checkNum
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = payee
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = payeeAddr
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = bizExpReimb
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = invAction
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = securityName
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = price
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = quantity
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = comm
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = amountTrf
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = budgAmount
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = shipToAddr
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = invoiceTrnsType
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = invoiceDueDate
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = taxAcct
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = taxRate
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = taxAmt
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = lineItemDesc
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = lineItemCatName
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = lineItemQty
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = lineItemPricePerUnit
					fXlsCol = fXlsCol + 1
					worksheet.Range(fExcelColumnName(fXlsCol) & fXlsRow).Text = lineItemTaxableFlag
					fXlsCol = fXlsCol + 1

					' Each ^ record takes exactly one row.
					fXlsRow = fXlsRow + 1

					' Clearing every slot keeps one record's split values from appearing in the
					' next record's row.
					For cntr = 0 To Val(Me.txtMaxSplitsNum.Text) - 1
						SplitCat(cntr) = ""
						SplitMemo(cntr) = ""
						SplitAmount(cntr) = ""
						SplitPercent(cntr) = ""
					Next
					'Re-initializes for new record
					QIFDate = ""
					amount = ""
					category = ""
					memo = ""
					clearedStatus = ""
					checkNum = ""
					payee = ""
					payeeAddr = ""
					bizExpReimb = ""
					invAction = ""
					securityName = ""
					price = ""
					quantity = ""
					comm = ""
					amountTrf = ""
					budgAmount = ""
					shipToAddr = ""
					invoiceTrnsType = ""
					invoiceDueDate = ""
					taxAcct = ""
					taxRate = ""
					taxAmt = ""
					lineItemDesc = ""
					lineItemCatName = ""
					lineItemQty = ""
					lineItemPricePerUnit = ""
					lineItemTaxableFlag = ""
				Case Else
					MsgBox("Error: line not recognized." & CRLF & CRLF & "sBuf = " & sBuf, MsgBoxStyle.Critical, vAppTitle)
			End Select
		Loop
		' The input is closed before the save, so only the workbook remains open at that point.
		FileClose(fnum)

		' SaveAs is the only step that writes to disk; an error before it leaves no output file.
		workbook.SaveAs(Me.txtExpFileName.Text)
		Msgbox("The converted file is:" & CRLF & CRLF & txtExpFileName.Text, MsgBoxStyle.Information, vAppTitle)
		Process.Start(txtExpFileName.Text)
Exit_fConvertFile2Xls:
		' The Nothing check matters because an error while opening the input jumps here before the
		' engine has been created.
		If Not excelEngine Is Nothing Then excelEngine.Dispose()
		Exit Function
Err_fConvertFile2Xls:
		' Only the input file number exists on this path; the workbook is released at the exit
		' label.
		FileClose(fnum)
		MsgBox(Err.Description, MsgBoxStyle.Critical, vAppTitle)
		GoTo Exit_fConvertFile2Xls
	End Function

	''' <summary>
	''' Maps 1 to 702 onto A to ZZ: 1 to 256 from a table rebuilt on each call, higher numbers from
	''' two of its letters. 1 gives A, 27 gives AA, 46 gives AT, 257 gives IW. Any number outside
	''' that range, including 0, gives an empty string.
	''' </summary>
	Public Function fExcelColumnName(ByVal pColNumber As Long) As String
		' Give an Excel Column number, will return the column name
		Dim ColumnLetters As String
		' The table is rebuilt on every call, and slot 0 is left unused so each index equals its
		' column number.
		Dim xlCol(256) As String
		ColumnLetters = ""
		xlCol(1) = "A"
		xlCol(2) = "B"
		xlCol(3) = "C"
		xlCol(4) = "D"
		xlCol(5) = "E"
		xlCol(6) = "F"
		xlCol(7) = "G"
		xlCol(8) = "H"
		xlCol(9) = "I"
		xlCol(10) = "J"
		xlCol(11) = "K"
		xlCol(12) = "L"
		xlCol(13) = "M"
		xlCol(14) = "N"
		xlCol(15) = "O"
		xlCol(16) = "P"
		xlCol(17) = "Q"
		xlCol(18) = "R"
		xlCol(19) = "S"
		xlCol(20) = "T"
		xlCol(21) = "U"
		xlCol(22) = "V"
		xlCol(23) = "W"
		xlCol(24) = "X"
		xlCol(25) = "Y"
		xlCol(26) = "Z"
		xlCol(27) = "AA"
		xlCol(28) = "AB"
		xlCol(29) = "AC"
		xlCol(30) = "AD"
		xlCol(31) = "AE"
		xlCol(32) = "AF"
		xlCol(33) = "AG"
		xlCol(34) = "AH"
		xlCol(35) = "AI"
		xlCol(36) = "AJ"
		xlCol(37) = "AK"
		xlCol(38) = "AL"
		xlCol(39) = "AM"
		xlCol(40) = "AN"
		xlCol(41) = "AO"
		xlCol(42) = "AP"
		xlCol(43) = "AQ"
		xlCol(44) = "AR"
		xlCol(45) = "AS"
		xlCol(46) = "AT"
		xlCol(47) = "AU"
		xlCol(48) = "AV"
		xlCol(49) = "AW"
		xlCol(50) = "AX"
		xlCol(51) = "AY"
		xlCol(52) = "AZ"
		xlCol(53) = "BA"
		xlCol(54) = "BB"
		xlCol(55) = "BC"
		xlCol(56) = "BD"
		xlCol(57) = "BE"
		xlCol(58) = "BF"
		xlCol(59) = "BG"
		xlCol(60) = "BH"
		xlCol(61) = "BI"
		xlCol(62) = "BJ"
		xlCol(63) = "BK"
		xlCol(64) = "BL"
		xlCol(65) = "BM"
		xlCol(66) = "BN"
		xlCol(67) = "BO"
		xlCol(68) = "BP"
		xlCol(69) = "BQ"
		xlCol(70) = "BR"
		xlCol(71) = "BS"
		xlCol(72) = "BT"
		xlCol(73) = "BU"
		xlCol(74) = "BV"
		xlCol(75) = "BW"
		xlCol(76) = "BX"
		xlCol(77) = "BY"
		xlCol(78) = "BZ"
		xlCol(79) = "CA"
		xlCol(80) = "CB"
		xlCol(81) = "CC"
		xlCol(82) = "CD"
		xlCol(83) = "CE"
		xlCol(84) = "CF"
		xlCol(85) = "CG"
		xlCol(86) = "CH"
		xlCol(87) = "CI"
		xlCol(88) = "CJ"
		xlCol(89) = "CK"
		xlCol(90) = "CL"
		xlCol(91) = "CM"
		xlCol(92) = "CN"
		xlCol(93) = "CO"
		xlCol(94) = "CP"
		xlCol(95) = "CQ"
		xlCol(96) = "CR"
		xlCol(97) = "CS"
		xlCol(98) = "CT"
		xlCol(99) = "CU"
		xlCol(100) = "CV"
		xlCol(101) = "CW"
		xlCol(102) = "CX"
		xlCol(103) = "CY"
		xlCol(104) = "CZ"
		xlCol(105) = "DA"
		xlCol(106) = "DB"
		xlCol(107) = "DC"
		xlCol(108) = "DD"
		xlCol(109) = "DE"
		xlCol(110) = "DF"
		xlCol(111) = "DG"
		xlCol(112) = "DH"
		xlCol(113) = "DI"
		xlCol(114) = "DJ"
		xlCol(115) = "DK"
		xlCol(116) = "DL"
		xlCol(117) = "DM"
		xlCol(118) = "DN"
		xlCol(119) = "DO"
		xlCol(120) = "DP"
		xlCol(121) = "DQ"
		xlCol(122) = "DR"
		xlCol(123) = "DS"
		xlCol(124) = "DT"
		xlCol(125) = "DU"
		xlCol(126) = "DV"
		xlCol(127) = "DW"
		xlCol(128) = "DX"
		xlCol(129) = "DY"
		xlCol(130) = "DZ"
		xlCol(131) = "EA"
		xlCol(132) = "EB"
		xlCol(133) = "EC"
		xlCol(134) = "ED"
		xlCol(135) = "EE"
		xlCol(136) = "EF"
		xlCol(137) = "EG"
		xlCol(138) = "EH"
		xlCol(139) = "EI"
		xlCol(140) = "EJ"
		xlCol(141) = "EK"
		xlCol(142) = "EL"
		xlCol(143) = "EM"
		xlCol(144) = "EN"
		xlCol(145) = "EO"
		xlCol(146) = "EP"
		xlCol(147) = "EQ"
		xlCol(148) = "ER"
		xlCol(149) = "ES"
		xlCol(150) = "ET"
		xlCol(151) = "EU"
		xlCol(152) = "EV"
		xlCol(153) = "EW"
		xlCol(154) = "EX"
		xlCol(155) = "EY"
		xlCol(156) = "EZ"
		xlCol(157) = "FA"
		xlCol(158) = "FB"
		xlCol(159) = "FC"
		xlCol(160) = "FD"
		xlCol(161) = "FE"
		xlCol(162) = "FF"
		xlCol(163) = "FG"
		xlCol(164) = "FH"
		xlCol(165) = "FI"
		xlCol(166) = "FJ"
		xlCol(167) = "FK"
		xlCol(168) = "FL"
		xlCol(169) = "FM"
		xlCol(170) = "FN"
		xlCol(171) = "FO"
		xlCol(172) = "FP"
		xlCol(173) = "FQ"
		xlCol(174) = "FR"
		xlCol(175) = "FS"
		xlCol(176) = "FT"
		xlCol(177) = "FU"
		xlCol(178) = "FV"
		xlCol(179) = "FW"
		xlCol(180) = "FX"
		xlCol(181) = "FY"
		xlCol(182) = "FZ"
		xlCol(183) = "GA"
		xlCol(184) = "GB"
		xlCol(185) = "GC"
		xlCol(186) = "GD"
		xlCol(187) = "GE"
		xlCol(188) = "GF"
		xlCol(189) = "GG"
		xlCol(190) = "GH"
		xlCol(191) = "GI"
		xlCol(192) = "GJ"
		xlCol(193) = "GK"
		xlCol(194) = "GL"
		xlCol(195) = "GM"
		xlCol(196) = "GN"
		xlCol(197) = "GO"
		xlCol(198) = "GP"
		xlCol(199) = "GQ"
		xlCol(200) = "GR"
		xlCol(201) = "GS"
		xlCol(202) = "GT"
		xlCol(203) = "GU"
		xlCol(204) = "GV"
		xlCol(205) = "GW"
		xlCol(206) = "GX"
		xlCol(207) = "GY"
		xlCol(208) = "GZ"
		xlCol(209) = "HA"
		xlCol(210) = "HB"
		xlCol(211) = "HC"
		xlCol(212) = "HD"
		xlCol(213) = "HE"
		xlCol(214) = "HF"
		xlCol(215) = "HG"
		xlCol(216) = "HH"
		xlCol(217) = "HI"
		xlCol(218) = "HJ"
		xlCol(219) = "HK"
		xlCol(220) = "HL"
		xlCol(221) = "HM"
		xlCol(222) = "HN"
		xlCol(223) = "HO"
		xlCol(224) = "HP"
		xlCol(225) = "HQ"
		xlCol(226) = "HR"
		xlCol(227) = "HS"
		xlCol(228) = "HT"
		xlCol(229) = "HU"
		xlCol(230) = "HV"
		xlCol(231) = "HW"
		xlCol(232) = "HX"
		xlCol(233) = "HY"
		xlCol(234) = "HZ"
		xlCol(235) = "IA"
		xlCol(236) = "IB"
		xlCol(237) = "IC"
		xlCol(238) = "ID"
		xlCol(239) = "IE"
		xlCol(240) = "IF"
		xlCol(241) = "IG"
		xlCol(242) = "IH"
		xlCol(243) = "II"
		xlCol(244) = "IJ"
		xlCol(245) = "IK"
		xlCol(246) = "IL"
		xlCol(247) = "IM"
		xlCol(248) = "IN"
		xlCol(249) = "IO"
		xlCol(250) = "IP"
		xlCol(251) = "IQ"
		xlCol(252) = "IR"
		xlCol(253) = "IS"
		xlCol(254) = "IT"
		xlCol(255) = "IU"
		xlCol(256) = "IV"
		' Values outside 1 to 702 match neither branch, so ColumnLetters keeps the empty value set
		' above.
		If pColNumber >= 1 And pColNumber <= 256 Then
			ColumnLetters = xlCol(pColNumber)
		ElseIf pColNumber > 256 And pColNumber <= 702 Then
			' Example: 427, the last column at N=100, gives 426\26 = 16 for P and 426 Mod 26 + 1 =
			' 11 for K, so PK; for inputs up to 702 only table slots 1 to 26 are read here.
			ColumnLetters = xlCol((pColNumber - 1) \ 26) & xlCol((pColNumber - 1) Mod 26 + 1)
		End If
		fExcelColumnName = ColumnLetters
	End Function

	Private Sub Grid_Loaded(sender As Object, e As RoutedEventArgs)
		' An angle of 0 runs the gradient left to right, from a strong blue to a pale blue-gray,
		' and it replaces the window background.
		Dim grBrush As New LinearGradientBrush( _
			   Color.FromRgb(12, 145, 236), _
			   Color.FromRgb(194, 211, 232), 0)

		Me.Background = grBrush
	End Sub

	''' <summary>
	''' Lets through only digit keys from both rows plus the editing and navigation keys listed;
	''' setting Handled stops every other key, including Up and Down, before it reaches the box.
	''' </summary>
	Private Sub txtMaxSplitsNum_PreviewKeyDown(sender As Object, e As Input.KeyEventArgs) Handles txtMaxSplitsNum.PreviewKeyDown
		Select Case (e.Key)
			Case Input.Key.Up, Input.Key.Down
				e.Handled = True
			' Key ranges work here because the key enumeration numbers these keys consecutively.
			Case Input.Key.NumPad0 To Input.Key.NumPad9
				'skip this range allowing pressing numbers on the key pad
			Case Input.Key.D0 To Input.Key.D9
				'skip this range allowing pressing numbers on the main keyboard
			Case Input.Key.Back, Input.Key.Tab, Input.Key.Return, Input.Key.Left, Input.Key.Right, Input.Key.Delete
				'skip these keys allowing editing and moving through the field
			Case Else
				e.Handled = True
		End Select
	End Sub

	''' <summary>
	''' Only warns: the value is neither restored nor kept in focus, which is why btnConvert_Click
	''' runs the same checks again before converting.
	''' </summary>
	Private Sub txtMaxSplitsNum_LostFocus(sender As Object, e As RoutedEventArgs) Handles txtMaxSplitsNum.LostFocus
		If IsNumeric(txtMaxSplitsNum.Text) = False Then
			Msgbox("Warning! Only numeric values between 1 and 100 are accepted.", MsgBoxStyle.Critical, vAppTitle)
		Else
			If Val(txtMaxSplitsNum.Text) < 1 Or Val(txtMaxSplitsNum.Text) > 100 Then
				Msgbox("Warning! Only numeric values between 1 and 100 are accepted.", MsgBoxStyle.Critical, vAppTitle)
			End If
		End If
	End Sub

	Private Sub mnuOnlineHelp_Click(sender As Object, e As RoutedEventArgs) Handles mnuOnlineHelp.Click
		' Hands the online help address to the system to open.
		Process.Start("https://www.authorsite.example/qif-converter-online-help")
	End Sub

	''' <summary>
	''' Shows the getting-started text in a new modal frmHelp, set up the same way as the About
	''' dialog.
	''' </summary>
	Private Sub mnuGettingStarted_Click(sender As Object, e As RoutedEventArgs) Handles mnuGettingStarted.Click
		Dim Msg
		Dim frmHelp As New frmHelp

		Msg = "QIF Converter v. 1.3.0" + vbCr + vbCr + _
			  "Copyright © 2005-2018 by Jane Doe" + vbCr + vbCr + _
			  "This program converts a QIF file exported, for example, from Microsoft Money to a TAB delimited text file readable by any spreadsheet program or, now, even directly in the latest Excel format." + vbCr + _
			  "It's very easy to start using this program." + vbCr + _
			  "Just type the name of the file that you want to convert in the 'QIF file to import' field, or use the browse button (magnifying glass) on its immediate right." + vbCr + _
			  "Then, in the 'Export file name' field type, or use the browse button as described above, the name of the file that the program will create as output." + vbCr + vbCr + _
			  "Now click on one of the 'Export format options', which are quite self-explanatory." + vbCr + _
			  "That's it! You're good to go." + vbCr + _
			  "If you want to know about the 'Other options' or any latest info, please visit the following page" + vbCr + _
			  "https://www.authorsite.example/qif-converter-online-help"
		frmHelp.btnGoToWebsite.Content = "Go to authorsite.example" + vbCr + " online help page"
		frmHelp.Title = "QIF Converter Getting Started"

		frmHelp.txtHelpMessage.Text = Msg
		frmHelp.ShowDialog()
	End Sub
End Class
