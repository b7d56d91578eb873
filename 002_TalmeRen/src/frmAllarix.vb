' Builds barcode images and a Crystal Reports record selection formula from the command line, then
' opens one of four label reports. The first argument holds hyphen-separated codes and the second
' a count of blank placeholder rows. Old type 'N' rows in S_ImageStorage are removed first. Then
' one placeholder row per count and one JPEG barcode row per code are inserted. Each code also
' adds an OR clause to strSelectionFor1. The report picked in frmInputBoxT receives that formula.
' Option Compare Text makes the string tests below, such as InStr and <>, ignore case.
Option Compare Text
Imports System.Data.SqlClient
Public Class frmAllarix
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Table name placed inside the {Table.field} references of the selection formula.
    ''' </summary>
    Dim TableBArCode As String = "S_BCodeItem"
    Dim TableNamePetOtehr As String = "S_BillSubPeta"

    Private Sub frmAllarix_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error GoTo ErrPart
        Dim myArgs() As String
        Dim i As Integer
        Dim nCount As Integer
        Dim strItemName1 As String
        Dim arrstr1() As String
        Dim j As Integer
        Dim nSrNo As Integer
        Dim strBCode As String
        Dim SQLSelect As String
        Dim SqlCmd As SqlCommand
        Dim SqlCncT1 As SqlConnection
        '/---------------------Image---------------------/
        Dim barCodeArray As Byte()
        Dim nSrNoQ As Integer
        Dim bmpBarcode As System.IO.MemoryStream
        Dim SqlInsertT As String
        Dim KonekceDBT As SqlConnection
        Dim CommandT As SqlCommand
        '/----------------------PetName--------------------/
        Dim strForPetNameWise As String
        Dim arrstrPetName() As String
        Dim k As Integer


        MyDatabase.fnSetParam(AppPath, ServarName, DbName, DSNName)
        strSelectionFor1 = ""
        ' Element 0 is the program path, so element 1 is the first real argument and element 2 the
        ' count.
        myArgs = System.Environment.GetCommandLineArgs()
        If myArgs.Length > 1 Then
            strItemName1 = myArgs(1)
            nCount = Val(myArgs(2))
            ' Only an argument containing a hyphen is processed; without one the sub finishes
            ' without inserting rows or showing a report.
            If InStr(strItemName1, "-") > 0 Then
                'Del. QrCode Temp File
                MyDatabase.fnDeleteRecords("S_ImageStorage where c001Type = 'N'")
                '/-----------------------For------------------------/
                If nCount >= 1 Then
                    ' Each pass adds a row with no image, type 'N' and the pass number as remarks,
                    ' numbered one above the current maximum iSrNo.
                    For i = 1 To nCount
                        nSrNoQ = Val(MyDatabase.fnGetValue("Select Max(iSrNo) from S_ImageStorage")) + 1
                        KonekceDBT = New SqlConnection(StrConnString)
                        SqlInsertT = "INSERT INTO S_ImageStorage(iSrNo,iINo,c001Type,c050Remarks) VALUES(" & nSrNoQ & ",1,'N','" & i & "')"
                        CommandT = New SqlCommand(SqlInsertT, KonekceDBT)
                        KonekceDBT.Open()
                        CommandT.Connection = KonekceDBT
                        CommandT.ExecuteNonQuery()
                        KonekceDBT.Close()
                        ' The same blank-code clause is assigned on every pass, so after the loop
                        ' the formula starts with it and each code below is joined with " or ".
                        strSelectionFor1 = " ({" & TableBArCode & ".c015BNo} = '' and {" & TableBArCode & ".c001SYN} =" & "'" & "N" & "'" & " ) "
                    Next
                End If

                strItemName1 = Trim(myArgs(1))
                ' For example "A1-*B2*" splits into "A1" and "*B2*"; a doubled or trailing hyphen
                ' yields empty parts, which the next test skips.
                arrstr1 = Split(strItemName1, "-")
                strBCode = ""
                strForPetNameWise = ""
                For Each strItemName1 In arrstr1
                    If strItemName1 <> "" Then
                        ' With a count of 0 the formula is still empty here, so the first code
                        ' opens it without " or ".
                        If strSelectionFor1 = "" Then
                            ' Single quotes are doubled so a code cannot end the quoted literal
                            ' inside the formula.
                            strSelectionFor1 = " ({" & TableBArCode & ".c015BNo} = '" & strItemName1.Replace("'", "''") & "' and {" & TableBArCode & ".c001SYN} =" & "'" & "N" & "'" & ") "
                        Else
                            strSelectionFor1 = strSelectionFor1 & " or  ({" & TableBArCode & ".c015BNo} = '" & strItemName1.Replace("'", "''") & "' and {" & TableBArCode & ".c001SYN} =" & "'" & "N" & "'" & ") "
                        End If
                        ' The formula matches the code as given, asterisks included, while the
                        ' image encodes it without them. "*B2*" is stored as "B2", and a code of
                        ' only asterisks gets a clause but no image row.
                        strBCode = strItemName1.Replace("*", "")
                        If strBCode <> "" Then
                            'Create a QR Code
                            picBarCode.Image = _Function.GenerateBarcode(strBCode)
                            bmpBarcode = New System.IO.MemoryStream
                            ' The generated image is encoded as JPEG into memory so its bytes can
                            ' go into the gImage column.
                            picBarCode.Image.Save(bmpBarcode, System.Drawing.Imaging.ImageFormat.Jpeg)
                            ' Read again for every code, so rows inserted earlier in this run are
                            ' counted.
                            nSrNo = Val(MyDatabase.fnGetValue("Select Max(iSrNo) from S_ImageStorage")) + 1
                            'put into database
                            barCodeArray = bmpBarcode.ToArray()
                            KonekceDBT = New SqlConnection(StrConnString)
                            SqlInsertT = "INSERT INTO S_ImageStorage(iSrNo,iINo,c001Type,gImage,c050Remarks) VALUES(@nSrNo,@iINo,@c001Type,@gImage,@c050Remarks) "
                            CommandT = New SqlCommand(SqlInsertT, KonekceDBT)
                            KonekceDBT.Open()
                            CommandT.Connection = KonekceDBT
                            CommandT.CommandType = CommandType.Text
                            CommandT.Parameters.Add("@nSrNo", SqlDbType.Int).Value = nSrNo
                            CommandT.Parameters.Add("@iINo", SqlDbType.Int).Value = 1
                            CommandT.Parameters.Add("@c001Type", SqlDbType.VarChar).Value = "N"
                            CommandT.Parameters.Add("@gImage", SqlDbType.Image).Value = barCodeArray
                            CommandT.Parameters.Add("@c050Remarks", SqlDbType.VarChar).Value = strBCode
                            CommandT.ExecuteNonQuery()
                            KonekceDBT.Close()
                            '/--------------------------------------------/
                        End If

                    End If
                Next
                MsgBox("Done1")

                '/-----------------------------------------
                frmInputBoxT.LblMess.Text = "1 ) QrCode1 Screen(Preview) " & vbCrLf & "2 ) QrCode2 Screen(Preview) " & vbCrLf & "3 ) QrCode3 Screen(Preview) " & vbCrLf & "4 ) QrCode4 Screen(Preview) "
                ' The dialog sets iInputBoxChiceGlob, which chooses one of the four report
                ' layouts.
                frmInputBoxT.ShowDialog()
                ' Choices 1 to 4 map to ItemBarCodeQr, ItemBarCodeQr1, ItemBarCodeQr2 and
                ' ItemBarCodeQr3. Any other value opens no report.
                If iInputBoxChiceGlob = 1 Then
                    strReportsPath1 = AppPath & "\Reports\ItemBarCodeQr.rpt"
                    fnShowReport2(strReportsPath1, strSelectionFor1, Cr1, "", "")
                ElseIf iInputBoxChiceGlob = 2 Then
                    strReportsPath1 = AppPath & "\Reports\ItemBarCodeQr1.rpt"
                    fnShowReport2(strReportsPath1, strSelectionFor1, Cr1, "", "")
                ElseIf iInputBoxChiceGlob = 3 Then
                    strReportsPath1 = AppPath & "\Reports\ItemBarCodeQr2.rpt"
                    fnShowReport2(strReportsPath1, strSelectionFor1, Cr1, "", "")
                ElseIf iInputBoxChiceGlob = 4 Then
                    strReportsPath1 = AppPath & "\Reports\ItemBarCodeQr3.rpt"
                    fnShowReport2(strReportsPath1, strSelectionFor1, Cr1, "", "")
                End If
            End If
        Else
            ' With no arguments the message is shown and End stops the whole application.
            MsgBox("Not")
            End
        End If
        Exit Sub
ErrPart:
        ' A failed insert leaves its connection open: close it.
        If KonekceDBT IsNot Nothing Then KonekceDBT.Close()
        MsgBox(Err.Description)
    End Sub
End Class
