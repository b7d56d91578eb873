' Generates QR code bitmaps, resizes images, and opens Crystal reports through an ActiveX report
' control. Both QR functions build a fresh encoder in the shared QREncoder field. Each leaves its
' result in the public barcodeImage field, which the next call overwrites and which is also the
' object returned. Report display reads strReportsTitle11 and DSNName from the Variables module
' and ReportConnect from the application settings, then sets the control's Action to run the
' report.
Imports System.Runtime.InteropServices
Imports ThoughtWorks.QRCode.Codec
Imports System.Data.SqlClient

Imports System.Management
Module _Function
   
    Dim QREncoder As QRCodeEncoder
    Dim QRcode As Boolean
    Dim QRimg As Image
    Dim QRbitmap As Bitmap
    Public barcodeImage As Bitmap
    Dim QR_foreColor As Color
    Dim QR_backColor As Color
    Dim colorName As String
    Dim SelectedFont As Font

    Dim X As Integer
    Dim Y As Integer

    Private Const WU_LOGPIXELSX As Integer = 88 '  { Logical pixels/inch in X                }
    Private Const WU_LOGPIXELSY As Integer = 90 '  { Logical pixels/inch in Y                }

    ''' <summary>
    ''' One inch is 1440 twips, so at 96 pixels per inch, 720 twips is half an inch, or 48 pixels.
    ''' </summary>
    Private Const TwipsPerInch As Integer = 1440

    Private PixelsPerInch As Integer

    Public strITemShortName, strLanguageType As String

    Public fSystemForeColor, fSystemBackColor As Double
    Private Declare Function InternetCheckConnection Lib "wininet.dll" _
    Alias "InternetCheckConnectionA" ( _
    ByVal lpszUrl As String, _
    ByVal dwFlags As Long, _
    ByVal dwReserved As Long) As Boolean

    ''' <summary>
    ''' Returns a capability of the device context hdc; with WU_LOGPIXELSX or WU_LOGPIXELSY it gives
    ''' the logical pixels per inch along that axis.
    ''' </summary>
    Public Declare Function GetDeviceCaps Lib "gdi32" (ByVal hdc As Integer, ByVal nIndex As Integer) As Integer
    Dim iAccYear As Integer = 1
    Public nSrNoJSideRoj As Integer = 1

    Public fMRateFromSetting As Double = 0
    Public iBarCodeindexFromSetting As Integer = 0
    Public strBarCodeNoAllYN As String = ""
    Public strSysBackImagePath As String = ""
    ''' <summary>
    ''' On empty input a message is shown and barcodeImage is returned as it stands, so the caller
    ''' gets the previous call's image or Nothing. Version 1 is the smallest QR symbol, and
    ''' alphanumeric mode covers only digits, upper-case letters, space and $%*+-./:, so only short
    ''' input made of those characters suits it.
    ''' </summary>
    Public Function GenerateBarcode(ByVal inputData As String) As Bitmap

        If inputData.Length <= 0 Then
            MsgBox("You must Include the data to be Encoded.", , "Data Error")
        Else
            QREncoder = New QRCodeEncoder
            QREncoder.QRCodeForegroundColor = System.Drawing.Color.Black
            QREncoder.QRCodeBackgroundColor = System.Drawing.Color.White
            QREncoder.QRCodeScale = 1
            QREncoder.QRCodeVersion = 1
            QREncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.ALPHA_NUMERIC
            QREncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.L

            ' If encoding fails, the message is shown and Nothing is returned, so the image of an
            ' earlier call is not taken for this data.
            Try
                'create the image and save it
                QRimg = QREncoder.Encode(inputData)
                ' Copies the encoded image into a new Bitmap so the encoder's image can be
                ' disposed on the next line while the copy stays usable.
                QRbitmap = New Bitmap(QRimg)
                QRimg.Dispose()
                ' The returned bitmap is this same shared object, so a caller that disposes the
                ' result also disposes what barcodeImage refers to.
                barcodeImage = QRbitmap

            Catch ex As Exception
                'error occured
                MsgBox(ex.Message)
                barcodeImage = Nothing
            End Try
        End If
        Return barcodeImage

    End Function

    ''' <summary>
    ''' Version 6, byte mode, scale 2: byte mode accepts any characters, so longer mixed-case text
    ''' fits. Empty input and encoding errors are handled as in GenerateBarcode.
    ''' </summary>
    Public Function GenerateBarcodeIRN(ByVal inputData As String) As Bitmap
        If inputData.Length <= 0 Then
            MsgBox("You must Include the data to be Encoded.", , "Data Error")
        Else
            QREncoder = New QRCodeEncoder
            QREncoder.QRCodeForegroundColor = System.Drawing.Color.Black
            QREncoder.QRCodeBackgroundColor = System.Drawing.Color.White
            QREncoder.QRCodeScale = 2
            QREncoder.QRCodeVersion = 6
            QREncoder.QRCodeEncodeMode = QRCodeEncoder.ENCODE_MODE.BYTE
            QREncoder.QRCodeErrorCorrect = QRCodeEncoder.ERROR_CORRECTION.L

            Try
                'create the image and save it
                QRimg = QREncoder.Encode(inputData)
                QRbitmap = New Bitmap(QRimg)
                QRimg.Dispose()
                barcodeImage = QRbitmap

            Catch ex As Exception
                'error occured
                MsgBox(ex.Message)
                barcodeImage = Nothing
            End Try
        End If
        Return barcodeImage
    End Function

    ''' <summary>
    ''' With preserveAspectRatio the image is scaled by the smaller of the two ratios, so it fits
    ''' inside size; otherwise it is stretched to size exactly.
    ''' </summary>
    Public Function ResizeImage(ByVal image As System.Drawing.Image, ByVal size As System.Drawing.Size, Optional ByVal preserveAspectRatio As Boolean = True) As System.Drawing.Image

        Dim width As Integer
        Dim height As Integer
        If preserveAspectRatio Then

            Dim originalWidth As Integer = image.Width
            Dim originalHeight As Integer = image.Height

            Dim percentWidth As Single = CSng(size.Width) / CSng(originalWidth)
            Dim percentHeight As Single = CSng(size.Height) / CSng(originalHeight)
            ' Example: 400×200 into 100×100 gives percentWidth 0.25 and percentHeight 0.5, so
            ' percent is 0.25 and the result is 100×50.
            Dim percent As Single = If(percentHeight < percentWidth, percentHeight, percentWidth)
            ' CInt rounds to nearest, with halves going to even; a side that rounds to 0 makes the
            ' Bitmap constructor below throw.
            width = CInt(originalWidth * percent)
            height = CInt(originalHeight * percent)
        Else
            width = size.Width
            height = size.Height
        End If

        Dim newImage As System.Drawing.Image = New System.Drawing.Bitmap(width, height)
        Dim graphicsHandle As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(newImage)
        graphicsHandle.InterpolationMode = System.Drawing.Drawing2D.InterpolationMode.HighQualityBicubic
        graphicsHandle.DrawImage(image, 0, 0, width, height)
        ' Only the Graphics is disposed; the source image and the returned bitmap remain with the
        ' caller.
        graphicsHandle.Dispose()

        Return newImage
    End Function
    ''' <summary>
    ''' The title is set only when strReportsTitle11 is non-empty, so otherwise the control keeps
    ''' whatever title it already had. When DSNName is "1", the report's stored connection is used;
    ''' otherwise the one that TalmeRen.exe.config names as ReportConnect.
    ''' Any error shows its description and skips the remaining steps.
    ''' </summary>
    Public Sub fnShowReport1(ByVal StrPathNameTT As String, ByVal strSelectionTT As String, ByVal CR2 As AxCrystal.AxCrystalReport, Optional ByVal strStorePath As String = "", Optional ByVal strEmailSubject As String = "")
        On Error GoTo displogin
        CR2.WindowShowExportBtn = True
        CR2.WindowShowProgressCtls = True
        CR2.WindowShowSearchBtn = True
        CR2.WindowShowProgressCtls = True
        CR2.WindowShowPrintBtn = True
        If Not strReportsTitle11 = "" Then
            CR2.ReportTitle = strReportsTitle11
        End If
        CR2.ReportFileName = StrPathNameTT
        ' Trim lets a padded " 1" count as "1" too.
        If Not Trim(DSNName) = "1" Then
            CR2.Connect = My.Settings.ReportConnect
        End If
        CR2.SelectionFormula = strSelectionTT
        ' Setting Action to 1 runs the report with the file, connection and selection formula set
        ' above.
        CR2.Action = 1
        ' Clearing the formula after the run keeps it from carrying over to the next report shown
        ' through the same control.
        CR2.SelectionFormula = ""
        CR2.Refresh()
        Exit Sub
displogin:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error")

    End Sub
    ''' <summary>
    ''' Runs exactly the same steps as fnShowReport1, with the same title, connection and error
    ''' handling rules, so a change to one does not reach the other.
    ''' </summary>
    Public Sub fnShowReport2(ByVal StrPathNameTT As String, ByVal strSelectionTT As String, ByVal CR2 As AxCrystal.AxCrystalReport, Optional ByVal strStorePath As String = "", Optional ByVal strEmailSubject As String = "")
        On Error GoTo displogin
        CR2.WindowShowExportBtn = True
        CR2.WindowShowProgressCtls = True
        CR2.WindowShowSearchBtn = True
        CR2.WindowShowProgressCtls = True
        CR2.WindowShowPrintBtn = True
        If Not strReportsTitle11 = "" Then
            CR2.ReportTitle = strReportsTitle11
        End If
        CR2.ReportFileName = StrPathNameTT
        If Not Trim(DSNName) = "1" Then
            CR2.Connect = My.Settings.ReportConnect
        End If
        CR2.SelectionFormula = strSelectionTT
        CR2.Action = 1
        CR2.SelectionFormula = ""
        CR2.Refresh()
        Exit Sub
displogin:
        MsgBox(Err.Description, MsgBoxStyle.Critical, "Error")

    End Sub

End Module
