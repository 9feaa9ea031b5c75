''' <summary>
''' Defines the <see cref="String">string</see> messages sent to or received by any <see cref="IPlugin.goMessage"></see> method.
''' </summary>
Public Module mdlInterfaceDefaultMessages

    ''' <summary>
    ''' Requests the plugin's fancy name.
    ''' </summary>
    Public Const gsIMsgDisplayText As String = "abx.DisplayText"
    ''' <summary>
    ''' Requests the licensed plugin version.
    ''' </summary>
    Public Const gsIMsgVersionText As String = "abx.VersionText"

    ''' <summary>
    ''' Allows the <see cref="IPlugin">plugin</see> to initialize all resources at load time.
    ''' </summary>
    Public Const gsIMsgInitialize As String = "abx.Initialize"
    ''' <summary>
    ''' Asks whether the <see cref="IPlugin">plugin</see> requires a licence.
    ''' </summary>
    Public Const gsIMsgLicenceRequired As String = "abx.LicenceRequired"
    ''' <summary>
    ''' Requests the length of the licence version.
    ''' </summary>
    Public Const gsIMsgLicenceVersionLength As String = "abx.LicenceVersionLength"

    ''' <summary>
    ''' Notifies the <see cref="IPlugin">plugin</see> that the framework is closing.
    ''' </summary>
    Public Const gsIMsgFrameworkClosing As String = "abx.FrameworkClosing"
    ''' <summary>
    ''' Notifies the <see cref="IPlugin">plugin</see> of a click on the console tray icon.
    ''' </summary>
    Public Const gsIMsgSysTrayClick As String = "abx.SysTrayClick"


    ''' <summary>
    ''' These keys are Const, so their values are compiled into every plugin that uses them.
    ''' Changing a string means rebuilding the console and all plugins; otherwise goMessage receives
    ''' keys the other side no longer recognises. Each key must stay unique, and all of them share
    ''' the "abx." prefix. Values returned for a key must be cast to the type named in that key's
    ''' comment.
    ''' </summary>
    Public Const gsIMsgEntry As String = "abx.Entry"

    ''' <summary>
    ''' Requests a form from the <see cref="IPlugin">plugin</see>.
    ''' </summary>
    Public Const gsIMsgGetForm As String = "abx.GetForm"
    ''' <summary>
    ''' Does the clsAvailablePlugin support multiple instances? Defaults to false.
    ''' </summary>
    Public Const gsIMsgOpenFormMultiple As String = "abx.OpenFormMultiple"
    ''' <summary>
    ''' Asks the <see cref="IPlugin">plugin</see> to check its database.
    ''' </summary>
    Public Const gsIMsgCheckDatabase As String = "abx.CheckDatabase"


    ''' <summary>
    ''' Requests a static property of the <see cref="IPlugin">interface plugin</see>.
    ''' <para>Returned values must be <c>Object</c> type-casted.</para>
    ''' </summary>
    Public Const gsIMsgGetProperty As String = "abx.GetProperty"
    ''' <summary>
    ''' Requests the extension panels of the <see cref="IPlugin">plugin</see>.
    ''' <para>Returned values must be <see cref="IExtensionForm">IExtensionForm</see> type-casted.</para>
    ''' </summary>
    Public Const gsIMsgGetExtensions As String = "abx.GetExtensions"
    ''' <summary>
    ''' Requests the gadgets of the <see cref="IPlugin">plugin</see>.
    ''' <para>Returned values must be <see cref="IGadgetForm">IGadgetForm</see> type-casted.</para>
    ''' </summary>
    Public Const gsIMsgGetGadgets As String = "abx.GetGadgets"

    ''' <summary>
    ''' Asks whether the <see cref="IPlugin">plugin</see> has a settings dialog.
    ''' </summary>
    Public Const gsIMsgHasSettingsDialog As String = "abx.HasSettingsDialog"
    ''' <summary>
    ''' Asks whether the <see cref="IPlugin">plugin</see> has a settings dialog for multiple selected items.
    ''' </summary>
    Public Const gsIMsgHasMultiSettingsDialog As String = "abx.HasMultiSettingsDialog"
    ''' <summary>
    ''' Asks whether the <see cref="IPlugin">plugin</see> has a user settings dialog.
    ''' </summary>
    Public Const gsIMsgHasUserSettingsDialog As String = "abx.HasUserSettingsDialog"


    ''' <summary>
    ''' Requests the menu items of the <see cref="IPlugin">plugin</see>.
    ''' <para>Returned values must be <c>MenuStrip</c> type-casted.</para>
    ''' </summary>
    Public Const gsIMsgGetMenuItems As String = "abx.GetMenuItems"
    ''' <summary>
    ''' Requests the menu images of the <see cref="IPlugin">plugin</see>.
    ''' <para>Returned values must be <c>ImageList</c> type-casted.</para>
    ''' </summary>
    Public Const gsIMsgGetMenuImages As String = "abx.GetMenuImages"


    ''' <summary>
    ''' Fired whenever the Console or any other plugin fires a TCP message.
    ''' </summary>
    Public Const gsIMsgTCP As String = "abx.TCP"
    ''' <summary>
    ''' Fired whenever the Console or any other plugin fires a telephony message.
    ''' </summary>
    Public Const gsIMsgTAPI As String = "abx.TAPI"
End Module
