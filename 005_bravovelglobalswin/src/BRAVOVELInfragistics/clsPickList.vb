Imports Infragistics.Win.UltraWinEditors

Namespace BRAVOVELInfragistics

    ''' <summary>
    ''' Bindet eine Auswahlliste (die Einträge einer Gruppe) an einen Combo. Die Einträge lädt
    ''' LoadPickList, der rechte Button "PickListButton" des Combos öffnet ihre Bearbeitung; beides
    ''' stellt die Anwendung bereit, die die Gruppen speichert, indem sie diese Klasse ableitet.
    ''' </summary>
    Public Class clsPickList

        Public Structure PickListParameters
            Public bSortByValue As Boolean
            Public bAddAllItem As Boolean
            Public sAllItemText As String
            Public oAllItemValue As Object
            Public bShowItems As Boolean
            Public bShowTag As Boolean
            Public iItemLength As Integer
            Public iValueLength As Integer
            Public bItemEqualsValue As Boolean
        End Structure

        Protected moCombo As UltraComboEditor
        Protected msGroup As String = ""
        Protected moParameters As PickListParameters

        Public Sub New()
            moParameters.bSortByValue = True
            moParameters.sAllItemText = "--Alle--"
            moParameters.oAllItemValue = -1
        End Sub

        Public Sub New(oCombo As UltraComboEditor)
            Me.New(oCombo, "")
        End Sub

        Public Sub New(oCombo As UltraComboEditor, sGroup As String)
            Me.New()
            Init(oCombo, sGroup)
        End Sub

        Public Sub New(oCombo As UltraComboEditor, sGroup As String, oParameters As PickListParameters)
            moParameters = oParameters
            Init(oCombo, sGroup)
        End Sub

        Private Sub Init(oCombo As UltraComboEditor, sGroup As String)
            moCombo = oCombo
            msGroup = sGroup
            If moCombo Is Nothing Then Exit Sub
            If moCombo.ButtonsRight("PickListButton") Is Nothing Then
                moCombo.ButtonsRight.Add(New EditorButton("PickListButton") With {.Text = "..."})
            End If
            AddHandler moCombo.EditorButtonClick, AddressOf PickListCombo_EditorButtonClick
            LoadPickList()
        End Sub

        ''' <summary>Der Button zum Bearbeiten der Liste wird angezeigt.</summary>
        Public Property bAllowEdit As Boolean
            Get
                Return EditButton() IsNot Nothing AndAlso EditButton().Visible
            End Get
            Set(value As Boolean)
                If EditButton() IsNot Nothing Then EditButton().Visible = value
            End Set
        End Property

        ''' <summary>Der Button zum Bearbeiten der Liste ist bedienbar.</summary>
        Public Property bEnableEdit As Boolean
            Get
                Return EditButton() IsNot Nothing AndAlso EditButton().Enabled
            End Get
            Set(value As Boolean)
                If EditButton() IsNot Nothing Then EditButton().Enabled = value
            End Set
        End Property

        Private Function EditButton() As EditorButton
            If moCombo Is Nothing Then Return Nothing
            Return moCombo.ButtonsRight("PickListButton")
        End Function

        ''' <summary>Füllt den Combo mit den Einträgen der Gruppe.</summary>
        Protected Overridable Sub LoadPickList()
        End Sub

        Protected Overridable Sub PickListCombo_EditorButtonClick(sender As Object, e As EditorButtonEventArgs)
        End Sub

    End Class

End Namespace
