Option Strict On
Option Explicit On


Namespace My.Resources
    
    '''<summary>
    '''  Eine stark typisierte Ressourcenklasse zum Suchen von lokalisierten Zeichenfolgen usw.
    '''</summary>
    <Global.System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "16.0.0.0"),  _
     Global.System.Diagnostics.DebuggerNonUserCodeAttribute()>  _
    Friend Class strings
        
        Private Shared resourceMan As Global.System.Resources.ResourceManager
        
        Private Shared resourceCulture As Global.System.Globalization.CultureInfo
        
        Friend Sub New()
        End Sub
        
        '''<summary>
        '''  Gibt die zwischengespeicherte ResourceManager-Instanz zurück, die von dieser Klasse verwendet wird.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    Dim temp As Global.System.Resources.ResourceManager = New Global.System.Resources.ResourceManager("renralin.console.shared.strings", GetType(strings).Assembly)
                    resourceMan = temp
                End If
                Return resourceMan
            End Get
        End Property
        
        '''<summary>
        '''  Überschreibt die CurrentUICulture-Eigenschaft des aktuellen Threads für alle
        '''  Ressourcenzuordnungen, die diese stark typisierte Ressourcenklasse verwenden.
        '''</summary>
        <Global.System.ComponentModel.EditorBrowsableAttribute(Global.System.ComponentModel.EditorBrowsableState.Advanced)>  _
        Friend Shared Property Culture() As Global.System.Globalization.CultureInfo
            Get
                Return resourceCulture
            End Get
            Set
                resourceCulture = value
            End Set
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die renralin-Fehlerbericht ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property renralinFehlerbericht() As String
            Get
                Return ResourceManager.GetString("renralinFehlerbericht", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehler beim Versenden von Fehlermeldung ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FehlerBeimVersendenVonFehlermeldung() As String
            Get
                Return ResourceManager.GetString("FehlerBeimVersendenVonFehlermeldung", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehlerbeschreibung: {0} {1} ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FehlerbeschreibungX0X1() As String
            Get
                Return ResourceManager.GetString("FehlerbeschreibungX0X1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehlermeldung konnte nicht versendet werden. Wurde in {0} gespeichert ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FehlermeldungKonnteNichtVersendetWerdenWur() As String
            Get
                Return ResourceManager.GetString("FehlermeldungKonnteNichtVersendetWerdenWur", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehlermeldung wurde versendet ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FehlermeldungWurdeVersendet() As String
            Get
                Return ResourceManager.GetString("FehlermeldungWurdeVersendet", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Fehlerreport: {0} {1} ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property FehlerreportX0X1() As String
            Get
                Return ResourceManager.GetString("FehlerreportX0X1", resourceCulture)
            End Get
        End Property
        
        '''<summary>
        '''  Sucht eine lokalisierte Zeichenfolge, die Name des Fehlermeldenden: {0} {1} ähnelt.
        '''</summary>
        Friend Shared ReadOnly Property NameDesFehlermeldendenX0X1() As String
            Get
                Return ResourceManager.GetString("NameDesFehlermeldendenX0X1", resourceCulture)
            End Get
        End Property
    End Class
End Namespace
