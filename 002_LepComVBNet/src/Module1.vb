' Drives the LEPCOM.DLL port routines from a console: it shows the setup dialog, tries to open the
' port, and reports a failure or closes the port again. The program then waits for Enter before it
' exits, whatever the outcome.
Option Strict Off
Option Explicit On

Imports System.Text.StringBuilder

Module Module1

' LepCom API calls
Private Declare Function LepComShowSetup Lib "LEPCOM.DLL" Alias "LepComShowSetup" () As Integer
Private Declare Function LepComOpen Lib "LEPCOM.DLL" Alias "LepComOpen" () As Integer
Private Declare Function LepComClose Lib "LEPCOM.DLL" Alias "LepComClose" () As Integer
Private Declare Function LepComWrite Lib "LEPCOM.DLL" Alias "LepComWrite" (ByVal str As Text.StringBuilder, ByVal size As Integer) As Integer
Private Declare Function LepComWriteString Lib "LEPCOM.DLL" Alias "LepComWriteString" (ByVal str As Text.StringBuilder) As Integer
Private Declare Function LepComRead Lib "LEPCOM.DLL" Alias "LepComRead" (ByVal str As Text.StringBuilder, ByVal size As Integer) As Integer
Private Declare Function LepComReadString Lib "LEPCOM.DLL" Alias "LepComReadString" (ByVal str As Text.StringBuilder, ByVal size As Long) As Long
Private Declare Function LepComGetRxLen Lib "LEPCOM.DLL" Alias "LepComGetRxLen" (ByVal mode As Long) As Long
Private Declare Function LepComWait4LF Lib "LEPCOM.DLL" Alias "LepComWait4LF" (ByVal TimeOut As Integer) As Integer

Sub Main()
    
    Dim Str As Text.StringBuilder
    Dim err As Long
    
    Console.WriteLine("LepCom DLL Simpe VB.net Example")

    Str = New Text.StringBuilder(1024)

    ' The setup dialog's return value goes into err but is never checked, and the open call's
    ' result overwrites it straight away.
    err = LepComShowSetup() ' show setup dialog

    ' open com port
    err = LepComOpen()
    ' A result not above zero counts as failure; after the message, execution still reaches the Enter
    ' prompt.
    If (err <= 0) Then
            Console.WriteLine( "Unable to open LEP device." )
    Else
        ' The port is closed only on the branch where the open succeeded; the close result is
        ' discarded.
        LepComClose() ' close com port
    End If

    Console.WriteLine("Press Enter to Continue")
    ' Console.Read blocks until the user presses Enter, which keeps the console window open.
    Console.Read()

End Sub

End Module
