' Shared helpers that connect plugin forms to the console's main form. A reference-counted wait
' overlay is kept in two shared fields, so nested show/close pairs display one overlay. The other
' members ask the main form, through reflection and only when IsRenraLin4 holds, for focus
' handling, section images and colors. They fall back to bundled resources or fixed colors when
' the host differs, the method is missing or it returns the wrong type.
Imports DevExpress.XtraBars
Imports DevExpress.XtraSplashScreen
Imports bravovel.globals.globals.UIElements
Imports System.Linq
Imports System.Windows.Forms
Imports renralin.console.plugins.interface
Imports System.Reflection

Public Class RenraLinFormHandler

    ''' <summary>
    ''' Overlay on the main form while at least one caller is waiting; Nothing when none is shown.
    ''' </summary>
    Private Shared _handle As IOverlaySplashScreenHandle
    ''' <summary>
    ''' Number of ShowWaitIndicator calls not yet matched by CloseWaitIndicator.
    ''' </summary>
    Private Shared _counter As Int32 = 0

    ''' <summary>
    ''' The overlay is created only when none exists and the main form has a window handle; that
    ''' call sets the count to 1, and every other call adds one. Example: two Show calls leave the
    ''' count at 2, and the overlay closes only on the second Close.
    ''' </summary>
    Public Shared Sub ShowWaitIndicator()
        If _handle Is Nothing And Not mdlGlobalConsole.goApplicationMainForm Is Nothing AndAlso goApplicationMainForm.Handle <> IntPtr.Zero Then
            _handle = SplashScreenManager.ShowOverlayForm(goApplicationMainForm)
            _counter = 1
        Else
            _counter += 1
        End If
    End Sub

    Public Shared Sub CloseWaitIndicator()
        _counter -= 1
        If _counter > 0 Then Return
        If Not _handle Is Nothing Then
            SplashScreenManager.CloseOverlayForm(_handle)
            _handle.Close()
            _handle.Dispose()
            _handle = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Removes the overlay no matter how many callers still count on it. The count is reset only
    ''' when an overlay existed.
    ''' </summary>
    Public Shared Sub CloseAllWaitIndicator()
        If Not _handle Is Nothing Then
            SplashScreenManager.CloseOverlayForm(_handle)
            _handle.Close()
            _handle.Dispose()
            _handle = Nothing
            _counter = 0
        End If
    End Sub

    ''' <summary>
    ''' Forwards to a public FocusSingleForm method found by name on the main form. On any other
    ''' host, or if that method is absent, the call does nothing.
    ''' </summary>
    Public Shared Sub FocusSingleForm(form As Form)
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("FocusSingleForm")
            If fk IsNot Nothing Then
                Dim param As New List(Of Object)() From {
                    form
                }
                fk.Invoke(goApplicationMainForm, param.ToArray())
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns a snapshot array of open forms without the main form. The main form is identified by
    ''' its full type name, which differs between the two host kinds.
    ''' </summary>
    Public Shared ReadOnly Property OpenForms As IEnumerable(Of Form)
        Get
            If RenraLinFormHandler.IsRenraLin4 Then
                Dim allForms = Application.OpenForms().OfType(Of Form)()
                Return allForms.Where(Function(f) f.[GetType]().FullName <> "renralin.console.views.MainView").ToArray()
            Else
                Dim allForms = Application.OpenForms().OfType(Of Form)()
                Return allForms.Where(Function(f) f.[GetType]().FullName <> "renralin.console.frmMain").ToArray()
            End If
        End Get
    End Property

    ''' <summary>
    ''' Detects the newer host only by the main form's Name being "MainView"; returns false while no
    ''' main form is set.
    ''' </summary>
    Public Shared ReadOnly Property IsRenraLin4 As Boolean
        Get
            Return goApplicationMainForm IsNot Nothing AndAlso goApplicationMainForm.Name = "MainView"
        End Get
    End Property

    Public Shared Function GetSectionLogo() As Image
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("GetSectionLogo")
            If fk IsNot Nothing Then
                Dim obj As Object = fk.Invoke(goApplicationMainForm, Nothing)
                If obj IsNot Nothing AndAlso TypeOf obj Is Image Then
                    Return CType(obj, Image)
                End If
            End If
        End If

        Return My.Resources.logo_none
    End Function

    Public Shared Function GetSectionImage() As Image
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("GetSectionImage")
            If fk IsNot Nothing Then
                Dim obj As Object = fk.Invoke(goApplicationMainForm, Nothing)
                If obj IsNot Nothing AndAlso TypeOf obj Is Image Then
                    Return CType(obj, Image)
                End If
            End If
        End If

        Return My.Resources.image_none
    End Function

    Public Shared Function GetSectionIcon() As Icon
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("GetSectionIcon")
            If fk IsNot Nothing Then
                Dim obj As Object = fk.Invoke(goApplicationMainForm, Nothing)
                If obj IsNot Nothing AndAlso TypeOf obj Is Icon Then
                    Return CType(obj, Icon)
                End If
            End If
        End If

        Return My.Resources.icon_none
    End Function

    ''' <summary>
    ''' Uses the same reflective lookup as the image getters, but the result must be a boxed Color;
    ''' otherwise the fixed opaque fallback below is returned.
    ''' </summary>
    Shared Function GetMainColor() As Color
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("GetMainColor")
            If fk IsNot Nothing Then
                Dim obj = fk.Invoke(goApplicationMainForm, Nothing)
                If obj IsNot Nothing AndAlso TypeOf obj Is Color Then
                    Return DirectCast(obj, Color)
                End If
            End If
        End If

        Return Color.FromArgb(255, 103, 62, 23)
    End Function

    Shared Function GetAkzentColor() As Color
        If IsRenraLin4 Then
            Dim fk = goApplicationMainForm.[GetType]().GetMethod("GetAkzentColor")
            If fk IsNot Nothing Then
                Dim obj = fk.Invoke(goApplicationMainForm, Nothing)
                If obj IsNot Nothing AndAlso TypeOf obj Is Color Then
                    Return DirectCast(obj, Color)
                End If
            End If
        End If
        Return Color.FromArgb(255, 34, 170, 225)
    End Function

End Class
