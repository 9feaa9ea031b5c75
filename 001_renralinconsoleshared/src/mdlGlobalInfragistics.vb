' Turns an UltraComboEditor into a pick list configured by "Name:=value;" pairs read from its Tag.
' The parsed settings and the combo are handed to clsConsolePickList, and editing is switched off
' whenever the application data has a KHKMandanten table.
Imports renralin.framework
Imports bravovel.globals.shared.Misc

Imports bravovel.globals.win.BRAVOVELInfragistics
Imports Infragistics.Win.UltraWinEditors
Imports Infragistics.Win.UltraWinGrid
Imports Infragistics.Win

Public Module mdlGlobalInfragistics
    Public Sub gPickList(ByVal oCombo As UltraComboEditor)
        gPickList(oCombo, Nothing)
    End Sub

    Public Sub gPickList(ByVal oCombo As UltraComboEditor, ByVal oRefreshCombo As UltraComboEditor)
        'Steht ein SQL Statement im Tag?
        Dim tPickListParams As clsPickList.PickListParameters
        ' The last argument of each gsParamStr call is the fallback for a missing key; CInt fails
        ' if a present value isn't numeric.
        tPickListParams.bSortByValue = gbIntToBool(CInt(gsParamStr("SortByValue", CStr(oCombo.Tag), ":=", ";"c, "-1")))
        tPickListParams.bAddAllItem = gbIntToBool(CInt(gsParamStr("AddAllItem", CStr(oCombo.Tag), ":=", ";"c, "0")))
        tPickListParams.sAllItemText = gsParamStr("AllItemText", CStr(oCombo.Tag), ":=", ";"c, "--Alle--")
        tPickListParams.oAllItemValue = gsParamStr("AllItemValue", CStr(oCombo.Tag), ":=", ";"c, "-1")
        tPickListParams.bShowItems = gbIntToBool(CInt(gsParamStr("ShowItem", CStr(oCombo.Tag), ":=", ";"c, "0")))
        tPickListParams.bShowTag = gbIntToBool(CInt(gsParamStr("ShowTag", CStr(oCombo.Tag), ":=", ";"c, "0")))
        tPickListParams.iItemLength = CInt(gsParamStr("ItemLength", CStr(oCombo.Tag), ":=", ";"c, "0"))
        tPickListParams.iValueLength = CInt(gsParamStr("ValueLength", CStr(oCombo.Tag), ":=", ";"c, "0"))

        ' The group name falls back to an empty string; the created pick list isn't kept here.
        Dim cPickList As New clsConsolePickList(oCombo, gsParamStr("GroupName", CStr(oCombo.Tag), ":=", ";"c, ""), tPickListParams)
        cPickList.bAllowEdit = gbIntToBool(CInt(gsParamStr("EditEnabled", CStr(oCombo.Tag), ":=", ";"c, "-1")))
        ' This ignores the Tag and depends only on whether KHKMandanten exists.
        cPickList.bEnableEdit = Not goData.oAppData.bExistsTable("KHKMandanten")
    End Sub
End Module
