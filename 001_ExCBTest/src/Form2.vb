' Fills an ExCB control on load with a ten-column player table and three sample rows. The load
' handler first registers the columns, then builds each row as a ten-element string array whose
' slots follow the column order, and passes it to AddRow. Ages come from the birth dates through
' Calc_Actual_Age in Module1. The image slots hold file paths under the Images folder beside the
' executable.
Imports ExCB

Public Class Form2

#Region "Form Events"

    ''' <summary>
    ''' Order matters here: columns are added before any row, so each row's ten values line up with
    ''' columns that already exist.
    ''' </summary>
    Private Sub Form2_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load

        '//// Β. Γίνονται οι ορισμοί των στηλών του ExCB.
        Players_Column_Definitions()

        Read_Players()

    End Sub

#End Region

#Region "Column Definitions"

    ''' <summary>
    ''' Ten columns are added, and their order decides which slot of the row array each one reads.
    ''' Adding or moving a column therefore means changing every row in Read_Players as well. The
    ''' two "◄ Country" columns share a header but differ in width and image size.
    ''' </summary>
    Private Sub Players_Column_Definitions()

        '/// ΑΠΟΚΡΥΨΗ ΣΤΗΛΗΣ.
        Excb1.AddColumn("ID", 0, HorizontalAlignment.Left, ExCB.ExCB.DataType._Numeric,
                        Nothing, Nothing, Nothing, 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        False, False, True, False)

        '/// ΤΥΠΟΣ: YesNo.
        Excb1.AddColumn("European", 90, HorizontalAlignment.Center, ExCB.ExCB.DataType._LogicImg,
                        Nothing, Color.Blue, Color.FromArgb(255, 242, 251), 30, 16, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// ΤΥΠΟΣ: Αριθμός χωρίς δεκαδικά.
        Excb1.AddColumn("Rank", 60, HorizontalAlignment.Center, ExCB.ExCB.DataType._Numeric,
                        Nothing, Nothing, Nothing, 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        True, False, True, True)

        '/// ΤΥΠΟΣ: Κείμενο.
        Excb1.AddColumn("Name", 130, HorizontalAlignment.Left, ExCB.ExCB.DataType._Text,
                        Nothing, Color.DarkBlue, Color.FromArgb(255, 253, 233), 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// ΤΥΠΟΣ: ImageFile.

        Excb1.AddColumn("◄ Country", 100, HorizontalAlignment.Center, ExCB.ExCB.DataType._Image,
                        Nothing, Nothing, Color.FromArgb(231, 255, 227), 90, 60, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, True)

        '/// ΤΥΠΟΣ: ImageFile.
        '/// Ορίσμος του στυλ εκτύπωσης του ImageFile = 1.
        Excb1.AddColumn("Photo", 120, HorizontalAlignment.Center, ExCB.ExCB.DataType._Image,
                        Nothing, Nothing, Color.FromArgb(255, 253, 233), 111, 148, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// ΤΥΠΟΣ: Ημερομηνία.
        Excb1.AddColumn("Birth Date", 90, HorizontalAlignment.Center, ExCB.ExCB.DataType._Date,
                        "dd.MMM.yyyy", Nothing, Nothing, 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// Αριθμός.
        Excb1.AddColumn("Age", 55, HorizontalAlignment.Center, ExCB.ExCB.DataType._Numeric,
                        Nothing, Color.White, Color.DarkBlue, 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// ΤΥΠΟΣ: Κείμενο.
        Excb1.AddColumn("Team", 160, HorizontalAlignment.Left, ExCB.ExCB.DataType._Text,
                        Nothing, Color.Maroon, Color.FromArgb(242, 248, 255), 0, 0, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, False)

        '/// ΤΥΠΟΣ: ImageFile.
        '/// Δεν εκτυπώνεται στην Print_Preview_Form.
        Excb1.AddColumn("◄ Country", 90, HorizontalAlignment.Center, ExCB.ExCB.DataType._Image,
                        Nothing, Nothing, Color.FromArgb(255, 245, 255), 45, 30, ExCB.ExCB.SizeMode._Stretch,
                        True, True, True, True)

    End Sub

    ''' <summary>
    ''' Builds three sample rows. The path is formed once and reused for every flag and photo file.
    ''' </summary>
    Private Sub Read_Players()

        ' StartupPath has no trailing separator, so one is appended; a forward slash, which
        ' Image.FromFile reads on Windows and under Mono alike.
        Dim Photos_Path As String = Application.StartupPath & "/Images/"

        ' Indices 0 to 9 give ten slots, one per column. Numbers, booleans and dates assigned here
        ' are converted to their string form implicitly.
        Dim item(9) As String

        item(0) = 456
        item(1) = True
        item(2) = 1
        item(3) = "Cristiano Ronaldo"
        item(4) = Photos_Path & "Portugal.PNG"
        item(5) = Photos_Path & "Ronaldo.PNG"
        item(6) = DateSerial(1985, 2, 5)
        ' item(6) is a string at this point, so it is converted back to Date before the age is
        ' computed. This round trip relies on the current culture's date format.
        item(7) = Calc_Actual_Age(item(6))
        item(8) = "Real Madrid C.F."
        item(9) = Photos_Path & "Spain.PNG"

        ' The same array is refilled for the next row, and each slot is overwritten before the
        ' next AddRow.
        Excb1.AddRow(item)

        item(0) = 789
        item(1) = False
        item(2) = 2
        item(3) = "Lionel Messi"
        item(4) = Photos_Path & "Argentina.PNG"
        item(5) = Photos_Path & "Messi.PNG"
        item(6) = DateSerial(1987, 6, 24)
        item(7) = Calc_Actual_Age(item(6))
        item(8) = "F. C. Barcelona"
        item(9) = Photos_Path & "Spain.PNG"

        Excb1.AddRow(item)

        item(0) = 123
        item(1) = True
        item(2) = 3
        item(3) = "Frank Ribéry"
        item(4) = Photos_Path & "France.PNG"
        item(5) = Photos_Path & "Ribery.PNG"
        item(6) = DateSerial(1983, 4, 7)
        item(7) = Calc_Actual_Age(item(6))
        item(8) = "F. C. Bayern Munchen"
        item(9) = Photos_Path & "Germany.PNG"

        Excb1.AddRow(item)

    End Sub

#End Region

End Class
