' Turns one command-line argument of the form id-text into a QR image stored in S_ImageStorage.
' The text after the hyphen is rendered by GenerateBarcodeIRN and saved as JPEG bytes in a row
' typed 'Q'. The id before the hyphen goes into c050Remarks. The application then ends.
Option Compare Text
Imports System.Data.SqlClient
Public Class frmIRNQRCode

    Private Sub frmIRNQRCode_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        On Error GoTo ErrPart
        MyDatabase.fnSetParam(AppPath, ServarName, DbName, DSNName)
        Dim myArgs() As String
        Dim strEN As String
        Dim strIDEN As String
        Dim strIDENValue As String
        Dim arrstrTemp() As String
        Dim KonekceDB As SqlConnection


        myArgs = System.Environment.GetCommandLineArgs()
        If myArgs.Length > 1 Then
            strEN = myArgs(1)

            ' Without a hyphen nothing is stored and the sub returns, leaving the form open.
            If InStr(strEN, "-") > 0 Then
                strIDENValue = Trim(myArgs(1))
                arrstrTemp = Split(strIDENValue, "-")
                ' Only the first two parts are used, so in "7-ABC-D" the encoded text is "ABC".
                strIDEN = arrstrTemp(0)
                strEN = arrstrTemp(1)


                picBarCode.Image = GenerateBarcodeIRN(strEN)
                Dim bmpBarcode As New System.IO.MemoryStream
                picBarCode.Image.Save(bmpBarcode, System.Drawing.Imaging.ImageFormat.Jpeg)

                Dim nSrNo As Integer
                ' The new row takes the next serial after the largest existing iSrNo.
                nSrNo = Val(MyDatabase.fnGetValue("Select Max(iSrNo) from S_ImageStorage")) + 1
                Dim barCodeArray As Byte()
                barCodeArray = bmpBarcode.ToArray()

                KonekceDB = New SqlConnection(StrConnString)
                Dim SqlInsert As String = "INSERT INTO S_ImageStorage(iSrNo,iINo,c001Type,gImage,c050Remarks) VALUES(@nSrNo,@iINo,@c001Type,@gImage,@c050Remarks) "

                Dim Command As New SqlCommand(SqlInsert, KonekceDB)
                KonekceDB.Open()
                Command.Connection = KonekceDB
                Command.CommandType = CommandType.Text
                Command.Parameters.Add("@nSrNo", SqlDbType.Int).Value = nSrNo
                Command.Parameters.Add("@iINo", SqlDbType.Int).Value = 1
                ' Type 'Q' separates these rows from the 'N' label rows.
                Command.Parameters.Add("@c001Type", SqlDbType.VarChar).Value = "Q"
                Command.Parameters.Add("@gImage", SqlDbType.Image).Value = barCodeArray
                Command.Parameters.Add("@c050Remarks", SqlDbType.VarChar).Value = strIDEN

                Command.ExecuteNonQuery()
                KonekceDB.Close()
                ' After the confirmation, End terminates the application.
                MsgBox("QrCode Done")
                End
            End If

        Else
            MsgBox("Not")
            End
        End If

        Exit Sub
ErrPart:
        ' A failed insert leaves its connection open: close it.
        If KonekceDB IsNot Nothing Then KonekceDB.Close()
        MsgBox(Err.Description)
    End Sub
End Class
