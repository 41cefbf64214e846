' Installs an Office add-in and its prerequisites from a Files folder under the current working
' directory, choosing packages by the Office version number passed in. InstallAddin runs a fixed
' sequence: two shared MSI packages and a patch executable, then a converter executable and an
' interop assembly package for that version, then the add-in package. OpenFile runs executables
' and msiexec runs MSI packages. Each waits for its installer to finish and returns False on a
' missing file or an error, and the first False stops the sequence. Every step appends to one log
' file through WriteToLogFile, and the failure path can open that file in Notepad.
' DetectOfficeVersion supplies the version number by starting Word through COM.
Imports System.IO
Module Globals

    'Routine to install office add-in, depending on the specified version.
    Public Function InstallAddin(ByVal ver As Integer) As Boolean
        ' All paths are built from CurDir(), so the installer must be launched with its working
        ' directory set to the folder that holds Files; otherwise every Exists check fails and the
        ' first step aborts.
        Dim oFileConverters As FileInfo = New FileInfo(CurDir() & "\Files\FileFormatConverters.exe")
        Dim oFileConverters2010 As FileInfo = New FileInfo(CurDir() & "\Files\FileFormatConverters2010.exe")
        Dim oFile2003PIA As FileInfo = New FileInfo(CurDir() & "\Files\O2003PIA.MSI")
        Dim oFile2007PIA As FileInfo = New FileInfo(CurDir() & "\Files\o2007pia.msi")
        Dim oFile2010PIA As FileInfo = New FileInfo(CurDir() & "\Files\o2010pia.msi")
        Dim oFileAddIn As FileInfo = New FileInfo(CurDir() & "\Files\OTPAddInSetup.msi")
        Dim oFileRegistryLockKey As FileInfo = New FileInfo(CurDir() & "\Files\lockbackRegKey.msi")
        Dim oFileExtens As FileInfo = New FileInfo(CurDir() & "\Files\extensibilityMSM.msi")
        Dim oFileKB907417 As FileInfo = New FileInfo(CurDir() & "\Files\kb907417.exe")

        WriteToLogFile("-----------------------------------------------------------------")
        WriteToLogFile("Initiating Office Add-In Installation.")
        WriteToLogFile("-----------------------------------------------------------------")
        WriteToLogFile("Detected Microsoft Office Version " & ver)
        ' Each step jumps to InstallFailed on its first failure, so all later packages are
        ' skipped. The shared prerequisites run for every version, even one that later falls to
        ' Case Else.
        If Not msiexec(oFileRegistryLockKey) Then GoTo InstallFailed
        WriteToLogFile("Installing " & oFileRegistryLockKey.FullName)
        If Not msiexec(oFileExtens) Then GoTo InstallFailed
        WriteToLogFile("Installing " & oFileExtens.FullName)
        If Not OpenFile(oFileKB907417) Then GoTo InstallFailed

        ' For example, ver 14 picks the 2010 converters and interop package. Any value other than
        ' 11 to 14 shows a message and returns False, skipping both the add-in step and the log
        ' prompt.
        Select Case ver
            Case Is = 11 'Microsoft Office 2003
                WriteToLogFile("Installing " & oFileConverters.FullName)
                If Not OpenFile(oFileConverters) Then GoTo InstallFailed
                WriteToLogFile("Installing " & oFile2003PIA.Name)
                If Not msiexec(oFile2003PIA) Then GoTo InstallFailed

            Case Is = 12 'Microsoft Office 2007
                WriteToLogFile("Installing " & oFileConverters.FullName)
                If Not OpenFile(oFileConverters) Then GoTo InstallFailed
                WriteToLogFile("Installing " & oFile2007PIA.Name)
                If Not msiexec(oFile2007PIA) Then GoTo InstallFailed

            ' 13 is accepted here, but DetectOfficeVersion returns 14 for its whole range from 13
            ' up to 15.
            Case Is = 13, Is = 14 'Microsoft Office 2010
                WriteToLogFile("Installing " & oFileConverters2010.FullName)
                If Not OpenFile(oFileConverters2010) Then GoTo InstallFailed
                WriteToLogFile("Installing " & oFile2010PIA.Name)
                If Not msiexec(oFile2010PIA) Then GoTo InstallFailed

            Case Else
                Dim msg As String = "Setup was unable to detect a valid version of Office 2003, 2007, or 2010 on your system." & _
                                    ControlChars.NewLine & ControlChars.NewLine & _
                                    "Installation of the Office Tools Microsoft Office AddIn cannot continue. "
                MsgBox(msg)
                WriteToLogFile(msg)
                Return False
        End Select

        WriteToLogFile("Installing " & oFileAddIn.Name)
        If Not msiexec(oFileAddIn) Then GoTo InstallFailed
        ' True is returned only when every step on the chosen path succeeded.
        Return True

InstallFailed:
        If MsgBox("There was an error installing the Office 2003 / 2007 AddIn." & ControlChars.NewLine & ControlChars.NewLine & _
                  "Would you like to view the error log?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton1) = MsgBoxResult.Yes Then
            ' This is the same file that WriteToLogFile appends to. Notepad is started without
            ' waiting, so the function returns False at once.
            Dim oFileLogFile As FileInfo = New FileInfo("C:\OTInstallLogFile.txt")
            If oFileLogFile.Exists() Then
                Shell("notepad.exe " & Chr(34) & oFileLogFile.FullName & Chr(34), AppWinStyle.MaximizedFocus, False)
            End If
        End If
        Return False
    End Function

    'Function that executes the specified file.
    Public Function OpenFile(ByVal file As FileInfo) As Boolean
        If Not file.Exists Then
            WriteToLogFile("Error executing file " & file.Name & ControlChars.NewLine & "File does not exist.")
            Return False
        End If

        Try
            ' Wait=True blocks until the program exits. Its exit code is not read, so only a
            ' failure to start the program counts as an error.
            Shell(file.FullName, AppWinStyle.NormalFocus, True)
            WriteToLogFile(file.Name & " installed successfully.")
            Return True
        Catch ex As Exception
            WriteToLogFile("Error executing file " & file.Name & ControlChars.NewLine & ex.Message)
            Return False
        End Try
    End Function

    'Function that installs the given file.
    Public Function msiexec(ByVal file As FileInfo) As Boolean
        If Not file.Exists Then
            WriteToLogFile("Error installing " & file.Name & ControlChars.NewLine & "File does not exist.")
            Return False
        End If

        Try
            ' /passive shows only a progress bar, with no prompts. The quotes keep paths that
            ' contain spaces intact. A package that fails or is cancelled ends with an exit code
            ' other than 0 (or 3010, installed but a restart is needed), which fails the step.
            Dim installer As Diagnostics.Process = Diagnostics.Process.Start("msiexec", "/passive /i " & Chr(34) & file.FullName & Chr(34))
            installer.WaitForExit()
            If installer.ExitCode <> 0 And installer.ExitCode <> 3010 Then Throw New Exception("msiexec ended with exit code " & installer.ExitCode)
            WriteToLogFile(file.Name & " installed successfully.")
            Return True
        Catch ex As Exception
            WriteToLogFile("Error executing file " & file.Name & ControlChars.NewLine & ex.Message)
            Return False
        End Try
    End Function

    'Function that detects which version of microsoft office is installed.
    Public Function DetectOfficeVersion() As Integer
        Try
            ' Creating the late-bound COM object fails when Word is not registered. Control then
            ' lands in the Catch and returns 0, which InstallAddin treats as an unsupported
            ' version.
            Dim objWord As Object = CreateObject("Word.Application")
            Dim version As Double = CDbl(objWord.Version)
            objWord.Quit()

            ' For example, Version "12.0" gives 12 and "14.0" gives 14. "16.0" matches no branch,
            ' so the function ends and returns the Integer default of 0.
            If version > 10.9999 And version < 12 Then
                Return 11

            ElseIf version >= 12 And version < 13 Then
                Return 12

            ElseIf version >= 13 And version < 15 Then
                Return 14
            End If

        Catch ex As Exception
            Return 0
        End Try
    End Function

    'Function that logs the install process in a text file.
    Public Sub WriteToLogFile(ByVal str As String)
        ' The file is opened and closed on each call, so every message is written out immediately.
        ' AppendText creates the file if it is absent. WriteLine plus NewLine leaves a blank line
        ' after each entry.
        Dim oFileLogFile As FileInfo = New FileInfo("C:\OTInstallLogFile.txt")
        Dim wr As StreamWriter = oFileLogFile.AppendText()
        wr.WriteLine(str & ControlChars.NewLine)
        wr.Close()
    End Sub

End Module
