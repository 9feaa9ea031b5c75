Imports System.Windows.Forms
Imports renralin.console.plugins.interface

''' <summary>
''' A console plugin for the tests: each overridable answer of clsPluginAdapter gives a value of its own.
''' </summary>
Public Class Plugin
    Inherits clsPluginAdapter

    Public Overrides Function goGetMenuItems() As String()
        ' One menu entry as key:=value pairs separated by ";", returned as it stands through
        ' abx.GetMenuItems.
        Return {"Section:=Test;Path:=Test\Open;Command:=Open;Form:=frmTest;Text:=Öffnen"}
    End Function

    Public Overrides Function goGetForm(Key As String) As Form
        ' A new form named after the key each time, and Nothing for any other key.
        Return If(Key = "frmTest", New Form With {.Name = Key}, Nothing)
    End Function

    Public Overrides Function gbHasSettingsDialog() As Boolean
        Return True
    End Function

    Public Overrides Function gbHasUserSettingsDialog() As Boolean
        Return False
    End Function

    Public Overrides ReadOnly Property gsVersionText As String
        Get
            Return "Test 2.0"
        End Get
    End Property

    Public Overrides ReadOnly Property gbLicenseRequired As Boolean
        Get
            Return True
        End Get
    End Property

    Public Overrides Function glInitialize() As Long
        ' A positive code keeps the plugin after Initialize; the tests expect it back as 7L.
        Return 7
    End Function

    Public Overrides Function gbOpenFormMultiple(Key As String) As Boolean
        Return False
    End Function

    Public Overrides Function goGetProperty(Key As String) As Object
        ' The answer contains the key, so a test can see which key arrived.
        Return "Wert von " & Key
    End Function

    Public Overrides Function goGetGadgets() As String()
        Return {"TestGadget"}
    End Function
End Class
