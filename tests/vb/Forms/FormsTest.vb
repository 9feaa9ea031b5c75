Imports System.Windows.Forms

Namespace Forms

    ''' <summary>Each form test ends with no window left open, also when it fails.</summary>
    Public MustInherit Class FormsTest
        Implements IDisposable

        Public Sub Dispose() Implements IDisposable.Dispose
            CloseAll()
        End Sub

        Protected Shared Function oFind(Of T As Control)(oForm As Form, sName As String) As T
            Return CType(oForm.Controls.Find(sName, True).Single(), T)
        End Function

        ''' <summary>Adds a file as a new document of the documents form, through its dialog frmDokumentNeu.</summary>
        Protected Shared Sub AddDocument(oForm As Form, sTitle As String, sFile As String)
            OnDialog("frmDokumentNeu", Function(d)
                                           oFind(Of Control)(d, "txtTitel").Text = sTitle
                                           oFind(Of Control)(d, "txtDatei").Text = sFile
                                           oFind(Of Button)(d, "cmdOK").PerformClick()
                                           Return True
                                       End Function)
            oFind(Of Button)(oForm, "cmdAddDoc").PerformClick()
        End Sub

        ''' <summary>A component of the form that is no control, such as a menu item.</summary>
        Protected Shared Function oMember(Of T)(oForm As Form, sName As String) As T
            Return CType(oForm.GetType().GetProperty(sName, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance).GetValue(oForm), T)
        End Function

    End Class

End Namespace
