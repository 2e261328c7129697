Imports System.Reflection
Imports Microsoft.Win32

''' <summary>
''' Starts and closes the program's main window on the UI thread, as a run of LTCALC2.exe does.
''' </summary>
Friend Module App

    Public ReadOnly Property Forms As LT_CALC2.My.MyProject.MyForms
        Get
            Return LT_CALC2.My.MyProject.Forms
        End Get
    End Property

    ''' <summary>The folder of LTCALC2.exe.</summary>
    Public ReadOnly Property ExeFolder As String
        Get
            Return IO.Path.GetDirectoryName(GetType(Form1).Assembly.Location)
        End Get
    End Property

    Public ReadOnly Property ScrPath As String
        Get
            Return IO.Path.Combine(ExeFolder, "数式作図.scr")
        End Get
    End Property

    ''' <summary>
    ''' Starts the program with the trial's start date stored daysAgo days ago, the way regSetDay
    ''' stores it, or with none stored (a first run). The stored date is read anew, as in a new
    ''' process.
    ''' </summary>
    Public Function Start(Optional ByVal daysAgo As Integer? = Nothing) As Form1
        CloseAll()
        Dim key = Registry.CurrentUser.CreateSubKey("Software\nan\sogo")
        If daysAgo.HasValue Then
            key.SetValue(File.keyday, File.EncryptString(Date.Today.AddDays(-daysAgo.Value).ToString(), CStr(1104)))
        Else
            key.DeleteValue(File.keyday, False)
        End If
        key.Close()
        GetType(File).GetField("regDayTyp", BindingFlags.NonPublic Or BindingFlags.Static).SetValue(Nothing, 0)

        Dim main = Forms.Form1
        main.Show()
        Ui.Settle()
        Return main
    End Function

    ''' <summary>Closes the main window, if open, and drops every default form instance.</summary>
    Public Sub CloseAll()
        If Forms.m_Form1 IsNot Nothing AndAlso Not Forms.m_Form1.IsDisposed AndAlso Forms.m_Form1.Visible Then
            Forms.m_Form1.Close()
        End If
        Forms.Form1 = Nothing
        Forms.Form2 = Nothing
        Forms.Dialog1 = Nothing
        Forms.AboutBox1 = Nothing
        Ui.Settle()
    End Sub

End Module
