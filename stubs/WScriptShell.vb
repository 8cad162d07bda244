' Stand-in for the Windows Script Host shell object ("WScript.Shell"), which has no COM server on
' Linux. CreateObject("WScript.Shell") finds this class by its ProgId. Only what the Actualizador
' calls: CreateShortcut and, on the shortcut, its properties and Save, which writes the shortcut
' file as plain text lines (target, icon, window style, description).
Imports System.IO
Imports System.Runtime.InteropServices

<ProgId("WScript.Shell"), ComVisible(True)>
Public Class WScriptShell

    Public Function CreateShortcut(ByVal Ruta As String) As AccesoDirecto
        Return New AccesoDirecto With {.FullName = Ruta}
    End Function

End Class

<ComVisible(True)>
Public Class AccesoDirecto
    Public Property FullName As String
    Public Property TargetPath As String
    Public Property IconLocation As String
    Public Property WindowStyle As Integer
    Public Property Description As String

    Public Sub Save()
        File.WriteAllLines(FullName, {"TargetPath=" & TargetPath, "IconLocation=" & IconLocation,
                                      "WindowStyle=" & WindowStyle, "Description=" & Description})
    End Sub
End Class
