' Backs up SLISM into the folder given (or .\Backup), reads a value from it and reads an amount
' in words: MyDBMSDLLExample.exe [folder]
Module Program
    Sub Main(ByVal args() As String)
        Dim db As New MyDBMSDLL.DatabaseHelper
        db.fnSetParam(CurDir(), "", "SLISM", "1")
        Dim folder As String = If(args.Length > 0, args(0), CurDir() & "\Backup")
        db.fnBackUpDataBase(folder, "SLISM")
        Console.WriteLine("Backup: " & folder & "\SLISM.bak")
        Console.WriteLine("Rows in S_ImageStorage: " & db.fnGetValue("Select Count(*) from S_ImageStorage"))
        Console.WriteLine(db.Words_Money(1234.56, "Rupees", "Paise"))
    End Sub
End Module
