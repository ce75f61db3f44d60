''' <summary>
''' The native key library of SydeMex.
''' </summary>
Public Module zalnelia3fx

    ''' <summary>
    ''' mfInitialize receives this by reference; the tests expect a zeroed value to leave later key
    ''' runs empty, and an nKeyVersion of 30 to restore them.
    ''' </summary>
    Public Structure MF_INITIAL_DATA
        Dim nKeyVersion As Integer
        Dim lpszTrunkDLL As String
    End Structure

    Public Structure MF_IDENTITY_KV17
        ''' <summary>
        ''' ByValArray with SizeConst 260 marshals szID inline as exactly 260 bytes, so the array
        ''' must hold that many before the structure goes to native code.
        ''' </summary>
        <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=260)> Dim szID() As Byte

        Public Sub Initialize()
            ' ReDim with upper bound 259 gives indices 0 to 259, which is 260 bytes and matches
            ' SizeConst.
            ReDim szID(259)
        End Sub
    End Structure

    ''' <summary>
    ''' Progress of mfGetKeysEx: first the negated count, then the position. Non-zero stops it.
    ''' </summary>
    Public Delegate Function MF_CALLBACK(ByVal nProgressBar As Integer, ByVal lpParams As IntPtr) As Integer

    ''' <summary>
    ''' Declare statements with no charset marshal their String parameters as ANSI strings.
    ''' </summary>
    Public Declare Function mfInitialize Lib "zalnelia3fx.dll" (ByRef lpInitialData As MF_INITIAL_DATA) As Integer
    Public Declare Function mfGetCountNumber Lib "zalnelia3fx.dll" (ByVal nFigures As Integer) As Integer
    Public Declare Function mfGetKeysEx Lib "zalnelia3fx.dll" (ByVal nSeed As Integer, ByVal nMode As Integer, ByVal nCount As Integer, ByRef lpIdentity As MF_IDENTITY_KV17, ByVal lpszKey As String, ByVal lpCallback As MF_CALLBACK) As Integer
    Public Declare Function mfPeekMessage Lib "zalnelia3fx.dll" (ByVal hWnd As IntPtr) As Integer
    Public Declare Function mfCaptureButton Lib "zalnelia3fx.dll" (ByVal hWndMain As IntPtr, ByVal hWndButton As IntPtr) As Integer
    ''' <summary>
    ''' The four version parts come back through the ByRef parameters, not through the return value.
    ''' </summary>
    Public Declare Function mfGetFileVersion Lib "zalnelia3fx.dll" (ByVal lpszFileName As String, ByRef nMajor As Integer, ByRef nMinor As Integer, ByRef nBuild As Integer, ByRef nRevision As Integer) As Integer

End Module
