Public Class frmGLAV

    'Графическая прорамма, замещающая программу 'htmtosee' 

    Dim FILE1, FILE2, FILE3, COT As String 'имена файлов

    Shared Sub Main()
        System.Windows.Forms.Application.Run(frmGLAV)
    End Sub

    '-------------------------------------- действие по нажатию кнопки 'Открыть файл'
    Private Sub btnOPEN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOPEN.Click
        ' вызов диалога открытия файлов
        Dim result As System.Windows.Forms.DialogResult = dlgOPEN.ShowDialog() 'вызов диалога открытия файлов
        If result = DialogResult.OK Then
            ' если выбраны файлу и нажата кнопка 'ОК'
            btnOPEN.Text = "Ждите..." 'смена вывода надписи на кнопке
            System.Windows.Forms.Application.DoEvents() 'перерисовка кнопки до обработки файлов
            Dim FILE As String
            For Each FILE In dlgOPEN.FileNames
                ' обработка каждого выбранного файла
                FILE1 = FILE ' загрузка имени файла в переменную FILE1
                IzmenIma() ' изменение имен файлов
            Next FILE
            btnOPEN.Text = "Загрузить файлы"
        End If
    End Sub

    '--------------------------------------- закрытие программы по кнопке выход
    Private Sub btnEXIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnEXIT.Click
        End
    End Sub

    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' анализ командной строки
        AnalizKomStroki()
        ' если файл указан в командной строке, обрабатываем его и завершаем работу
        If FILE1 <> "" Then
            ' In command-line mode the file is processed before the form is shown, and then the
            ' program exits.
            IzmenIma()
            End
        End If
        ' иначе инициализируем базовые параметры диалогового окна
        InitializeOpenFileDialog()
    End Sub

    Private Sub InitializeOpenFileDialog()
        ' инициализация окна открытия файла
        dlgOPEN.Filter = "Web files (*.css;*.js;*.htm;*.html)|*.css;*.js;*.htm;*.html|" & _
            "All files (*.*)|*.*"
        dlgOPEN.Multiselect = True
        dlgOPEN.FilterIndex = 1
        dlgOPEN.FileName = ""
        dlgOPEN.Title = "Выберите один или несколько файлов"
    End Sub

    Private Sub ConvertFile()
        'преобразование текста
        Dim LINS(99999) As String
        '------ Считываем файл в массив строк 
        Dim ChN As Integer = FreeFile()
        FileOpen(ChN, FILE1, OpenMode.Input, OpenAccess.Default)
        Dim I As Integer = 0
        Dim LIN As String = ""
        Do While EOF(ChN) <> True
            ' Lines are stored from index 1, so at most 99999 lines fit. A longer file raises an
            ' error that IzmenIma's handler catches.
            I = I + 1
            LINS(I) = LineInput(ChN)
        Loop
        FileClose(ChN)
        '----------- убираем табуляции
        Dim J As Integer
        Dim J1 As Integer
        For J = 1 To I
            LIN = LINS(J)
            Do
                J1 = InStr(1, LIN, vbTab, CompareMethod.Binary)
                If J1 > 0 Then
                    ' Tabs become spaces before the double-space pass, so mixed runs of tabs and
                    ' spaces also collapse to one space.
                    LIN = Mid(LIN, 1, J1 - 1) & " " & Mid(LIN, J1 + 1)
                End If
            Loop While J1 > 0
            LIN = Trim(LIN)
            LINS(J) = LIN
        Next J
        '-------------------- убираем дубль пробелов
        For J = 1 To I
            LIN = LINS(J)
            Do
                J1 = InStr(1, LIN, "  ", CompareMethod.Binary)
                If J1 > 0 Then
                    ' Keeps the first space of the pair and drops the second, so a run of N spaces
                    ' needs N-1 passes: "a    b" takes three passes to become "a b".
                    LIN = Mid(LIN, 1, J1) & Mid(LIN, J1 + 2)
                End If
            Loop While J1 > 0
            LIN = Trim(LIN)
            LINS(J) = LIN
        Next J
        '----- замена символов 13 и 10 на 32
        LIN = ""
        For J = 1 To I
            ' Line breaks become single spaces. Blank lines stay in the list, so lines "a", "",
            ' "b" join as "a  b".
            If J > 1 Then LIN = LIN & " "
            LIN = LIN & LINS(J)
        Next J

        '-------------------------------------------- заменяем файл 
        ' сохраняем новые данные во временном файле
        Dim ChN1 As Integer = FreeFile()
        FileOpen(ChN1, FILE2, OpenMode.Output)
        ' Print adds no line terminator, so the output is exactly one line. An empty input file
        ' gives an empty output file.
        Print(ChN1, LIN)
        FileClose(ChN1)
    End Sub

    Private Sub AnalizKomStroki()
        ' аннализ командной строки
        If Command() = "" Then Exit Sub
        Dim coin As String 'переменная коммандной строки (полное имя файла)
        For Each coin In My.Application.CommandLineArgs
            ' Only the last argument is kept.
            COT = coin
            FILE1 = COT
        Next
    End Sub

    Private Sub IzmenIma()
        On Error GoTo L0 'включаем обработчик ошибок
        ' получение всех компонентов имени файла, в том числе и путма
        Dim FI = My.Computer.FileSystem.GetFileInfo(FILE1)
        Dim MIA, PUT As String
        PUT = FI.DirectoryName
        ' DirectoryName ends with a backslash only for a drive root.
        If Microsoft.VisualBasic.Right(PUT, 1) <> "\" Then
            PUT = PUT & "\"
        End If
        ' Имя файла
        MIA = FI.Name
        ' новое имя
        FILE2 = PUT & MIA & ".tmp" ' новое имя, переиенованный файл
        FILE3 = PUT & MIA & ".bak" ' резервное имя, для исходного файла
        '-------------------------------------------------------- преобразуем текст файла1 в file2'
        Call ConvertFile()
        '--------------------------------------------- теперь переименовываем файлы
        If Dir(FILE3, FileAttribute.Normal) <> "" Then
            Kill(FILE3) 'удаляем имя FILE3, если такое имя уже есть
        End If
        Rename(FILE1, FILE3) 'файл file1 получаем имя file3
        Rename(FILE2, FILE1) 'file2 получает имя file1
        Exit Sub ' стандартный выход
' Any error ends the whole process, and in dialog mode the remaining selected files are skipped.
' In command-line mode (COT is set) the message goes to standard error and the exit code is 1.
L0:     'обработка ошибок
        If COT = "" Then
            MsgBox("Ошибка выполнения, проблема с файлами", MsgBoxStyle.Critical)
        Else
            Console.Error.WriteLine("Ошибка выполнения, проблема с файлами")
            Environment.Exit(1)
        End If
        End
    End Sub


    Private Sub btnHELP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHELP.Click
        Dim msg As String = "Программа 'htm2line.exe' (текущая версия 2 от 27.03.24)." + vbCr
        msg += vbCr
        msg += "Программа предназначена для вытягивания в одну линию " + _
            "содержимого файлов стилей, скриптов и кода страниц сайтов, " + _
            "то есть текстовых файлов типа 'css', 'js', 'htm' и т.д." + vbCr
        msg += "Файл сохраняется под тем же именем, но первоначальная версия " + _
        "сохраняется в файле с добавлением к имени расширения 'bak'." + vbCr
        msg += "В преобразуемом файле должно быть не более 99999 строк." + vbCr
        msg += vbCr
        msg += "Программу можно вызывать из консоли с указанием в качестве " + _
        "параметра одного имени преобразуемого файла." + vbCr
        msg += "Если используется оконный режим (запуск без параметров), то " + _
        "в диалоге выбора имен можно сразу выбрать несколько файлов." + vbCr
        msg += vbCr
        msg += "Программа предназначена для свободного распространения." + vbCr
        msg += vbCr
        msg += "Автор программы И.И.Петров, сайт автора - 'https://author.example'." + vbCr
        msg += "Подробное описание программы и особенности ее применения читайте на " + _
            "странице программы - 'https://software.example/inform/htm2line.htm'."
        MsgBox(msg)
    End Sub


    Private Sub frmGLAV_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        '-------------------------------- нельзя закрывать крестиком - только кнопкой 'Выход'
        MsgBox("Для выхода из программы используйте кнопку 'Выход'")
        ' Closing is always cancelled, so only the exit button ends the program.
        e.Cancel = True
    End Sub
End Class
