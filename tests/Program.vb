Imports System.Reflection

''' <summary>
''' Runs every Public Sub of the classes whose names end in "Tests", in file order, on this UI
''' thread, and ends with the line "N passed, N failed".
''' </summary>
Module Program
    <STAThread>
    Function Main(args As String()) As Integer
        Dim passed = 0, failed = 0
        Dialogs.Start()
        Dim classes = GetType(Program).Assembly.GetTypes().Where(Function(t) t.Name.EndsWith("Tests")).OrderBy(Function(t) t.MetadataToken)
        For Each testClass In classes
            For Each test In testClass.GetMethods(BindingFlags.Public Or BindingFlags.Instance Or BindingFlags.DeclaredOnly).OrderBy(Function(m) m.MetadataToken)
                If args.Length > 0 AndAlso Not args.Any(Function(a) test.Name.Contains(a)) Then Continue For
                Dialogs.Reset()
                Try
                    test.Invoke(Activator.CreateInstance(testClass), Nothing)
                    passed += 1
                    Console.WriteLine("PASS " & testClass.Name & "." & test.Name)
                Catch ex As TargetInvocationException
                    failed += 1
                    Console.WriteLine("FAIL " & testClass.Name & "." & test.Name & ": " & ex.InnerException.ToString())
                Finally
                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                        f.Dispose()
                    Next
                End Try
            Next
        Next
        Console.WriteLine(passed & " passed, " & failed & " failed")
        Return If(failed = 0, 0, 1)
    End Function
End Module

''' <summary>Assertions that throw with what was expected.</summary>
Module Check
    Sub Equal(expected As Object, actual As Object, Optional what As String = "")
        If Not Object.Equals(expected, actual) Then Throw New Exception(what & " expected <" & expected & "> but was <" & actual & ">")
    End Sub

    Sub Contains(part As String, text As String)
        If text Is Nothing OrElse Not text.Contains(part) Then Throw New Exception("expected <" & part & "> in <" & text & ">")
    End Sub

    Sub IsTrue(condition As Boolean, what As String)
        If Not condition Then Throw New Exception(what)
    End Sub
End Module

''' <summary>The program's forms as a user meets them, and their private handlers.</summary>
Module UI
    ''' <summary>Form1 as the program starts it: created, shown and loaded.</summary>
    Function Start() As Form1
        Dim form As New Form1
        form.Show()
        Application.DoEvents()
        Return form
    End Function

    ''' <summary>Calls a handler or routine of the form, as the click on its control does.</summary>
    Sub Click(target As Object, handler As String)
        Dim method = target.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance)
        Dim args As Object() = If(method.GetParameters().Length = 2, New Object() {target, EventArgs.Empty}, New Object() {})
        Try
            method.Invoke(target, args)
        Catch ex As TargetInvocationException
            Throw ex.InnerException
        End Try
        Application.DoEvents()
    End Sub

    ''' <summary>A private field of the form, such as a setting read from options.ini.</summary>
    Function Field(target As Object, name As String) As Object
        Return target.GetType().GetField(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).GetValue(target)
    End Function

    ''' <summary>Changes a setting that RefreshOptions read into its buffer.</summary>
    Sub Setting(target As Object, name As String, value As String)
        Dim buffer = CType(Field(target, name), Text.StringBuilder)
        buffer.Clear().Append(value)
    End Sub

    ''' <summary>
    ''' Puts a recording xdg-open first on PATH: each target handed to the default program is
    ''' written as a line of the file whose path this returns, emptied here.
    ''' </summary>
    Function RecordDefaultProgram() As String
        Dim folder = IO.Path.GetFullPath("default-program")
        Dim record = IO.Path.Combine(folder, "opened")
        Dim script = IO.Path.Combine(folder, "xdg-open")
        IO.Directory.CreateDirectory(folder)
        IO.File.WriteAllText(script, "#!/bin/sh" & vbLf & "echo ""$1"" >> '" & record & "'" & vbLf)
        Process.Start("chmod", "+x '" & script & "'").WaitForExit()
        IO.File.WriteAllText(record, "")
        Dim path = Environment.GetEnvironmentVariable("PATH")
        If Not path.StartsWith(folder & ":") Then Environment.SetEnvironmentVariable("PATH", folder & ":" & path)
        Return record
    End Function

    ''' <summary>The targets recorded so far, waiting up to five seconds for the expected count.</summary>
    Function Opened(record As String, expected As Integer) As String()
        Dim waited = Stopwatch.StartNew()
        Dim lines = IO.File.ReadAllLines(record)
        While lines.Length < expected AndAlso waited.ElapsedMilliseconds < 5000
            Threading.Thread.Sleep(50)
            lines = IO.File.ReadAllLines(record)
        End While
        Return lines
    End Function

    Function Column(grid As DataGridView, row As Integer, name As String) As String
        Return Convert.ToString(grid.Rows(row).Cells(name).Value, Globalization.CultureInfo.InvariantCulture)
    End Function
End Module

''' <summary>
''' Answers the program's modal windows as a person would: records the text of each message box
''' and closes it with the next queued answer (OK when none), picks FileToOpen in a file dialog, and
''' hands other windows to the test's own Handler, which must not block: what opens another modal
''' window goes through BeginInvoke.
''' </summary>
Module Dialogs
    Public ReadOnly Texts As New List(Of String)
    Public ReadOnly Answers As New Queue(Of DialogResult)
    Public Handler As Func(Of Form, Boolean)
    Public FileDialog As FileDialog
    Public FileToOpen As String
    Private WithEvents Watch As New Timer With {.Interval = 50}
    Private ReadOnly Handled As New HashSet(Of Form)

    Sub Start()
        Watch.Start()
    End Sub

    Sub Reset()
        Texts.Clear()
        Answers.Clear()
        Handler = Nothing
        FileDialog = Nothing
        FileToOpen = Nothing
    End Sub

    ReadOnly Property All As String
        Get
            Return String.Join(vbLf, Texts)
        End Get
    End Property

    Private Sub Watch_Tick(sender As Object, e As EventArgs) Handles Watch.Tick
        Handled.RemoveWhere(Function(f) Not f.Visible)
        For Each f In Application.OpenForms.Cast(Of Form).ToList()
            If Not f.Modal OrElse Not f.Visible OrElse Handled.Contains(f) Then Continue For
            Handled.Add(f)
            If FileDialog IsNot Nothing AndAlso FileToOpen IsNot Nothing Then
                Dim flags = BindingFlags.NonPublic Or BindingFlags.Instance
                CType(GetType(FileDialog).GetField("fileNameComboBox", flags).GetValue(FileDialog), ComboBox).Text = FileToOpen
                FileToOpen = Nothing
                Dim open = CType(GetType(FileDialog).GetField("openSaveButton", flags).GetValue(FileDialog), Button)
                f.BeginInvoke(Sub() open.PerformClick())
                Continue For
            End If
            Dim message = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
            If message Is Nothing AndAlso Handler IsNot Nothing AndAlso Handler(f) Then Continue For
            Texts.Add(f.Text & ": " & If(message IsNot Nothing, CStr(message.GetValue(f)), ""))
            f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
        Next
    End Sub
End Module
