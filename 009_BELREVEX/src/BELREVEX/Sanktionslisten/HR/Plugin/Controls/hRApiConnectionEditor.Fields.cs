/*
 * Holds the state of the HR API connection editor: the settings row it edits, the component
 * container released in Dispose, and the DevExpress editors and layout items that make up the
 * form. The fields come in repeating blocks, each headed by a LayoutControl and followed by the
 * same set of editors (ButtonEdit, CheckEdit, TextEdit, two ImageComboBoxEdits, SpinEdit, a second
 * ButtonEdit), with later blocks adding ToggleSwitches and SimpleSeparators. The constructor binds
 * editors from the first block, plus toggle35 and toggle36, to fields of the edited row. The
 * connection handlers read the first block's URL, user, password, database and mandator editors to
 * build HRConnector calls.
 */
using DevExpress.XtraGrid.Views.Grid;

namespace BELREVEX.Sanktionslisten.HR.Plugin.Controls
{
    public partial class hRApiConnectionEditor : EditFormUserControl
    {
        /// <summary>
        /// Backing field of CurrentRow and null until that property is set. LoadDatabases,
        /// LoadMandators and OnValidating each check it for null. The URL, user, password and
        /// database change handlers compare editor values against it with a null-conditional, so a
        /// null row counts as "changed". OnValidating writes the display names Database and Mandant
        /// back into this object.
        /// </summary>
        private Belrevex.HR.Core.Models.HRApisettings apiSettings;
        /// <summary>
        /// Container released in Dispose, and only when Dispose runs with disposing true and the
        /// field is not null.
        /// </summary>
        private System.ComponentModel.IContainer components;
        /// <summary>
        /// Root layout of the first block, which is the block whose editors the constructor binds
        /// and the connection handlers read.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup1;
        /// <summary>
        /// Bound to the row's "Active" field in the constructor.
        /// </summary>
        private DevExpress.XtraEditors.CheckEdit checkEdit1;
        /// <summary>
        /// Bound to "User". FetchMandators passes its text to HRConnector as the user, and
        /// OnUserChanged compares it with CurrentRow.User to decide whether to reset both combo
        /// lists.
        /// </summary>
        private DevExpress.XtraEditors.TextEdit textEdit1;
        /// <summary>
        /// Bound to "DatabaseKey". Each item shows a database name and stores its key as the value,
        /// so EditValue is the key and Text is the name. The list holds at most the stored entry
        /// until OpenDropDownDatabases fills it from the server. Its EditValue, converted to a
        /// string, is the database argument for the mandator query.
        /// </summary>
        private DevExpress.XtraEditors.ImageComboBoxEdit databaseCombo;
        /// <summary>
        /// Bound to "MandantId". Each item shows a company name and stores MdNr as the value.
        /// LoadMandators seeds it with the stored entry, and FetchMandators refills it from the
        /// server.
        /// </summary>
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox2;
        /// <summary>
        /// Bound to "PasswordResolved". Its text is the password passed to HRConnector in
        /// FetchMandators. A change that differs from the stored value makes OnPasswordChanged
        /// reset both combo lists.
        /// </summary>
        private DevExpress.XtraEditors.ButtonEdit buttonEdit1;
        /// <summary>
        /// Bound to the row's "Index" field.
        /// </summary>
        private DevExpress.XtraEditors.SpinEdit numberSpinEdit;
        /// <summary>
        /// Bound to "URL". Its text is the base address for every HRConnector built in this
        /// control. TestConnection requires it to be non-blank and an absolute URI before calling
        /// the server.
        /// </summary>
        private DevExpress.XtraEditors.ButtonEdit buttonEdit2;
        /// <summary>
        /// OnLoadNew sets this group back to its first tab page, index 0, each time a row is loaded
        /// for editing.
        /// </summary>
        private DevExpress.XtraLayout.TabbedControlGroup tabGroup;
        /// <summary>
        /// A TabbedControlGroup shows each of its LayoutControlGroups as one tab page. The groups
        /// and items below arrange the first block's editors inside those pages.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup3;
        /// <summary>
        /// A LayoutControlItem places one control inside a layout group. An EmptySpaceItem reserves
        /// blank space between items.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControlItem layoutItem1;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup4;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem3;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup5;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem5;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup6;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem6;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem7;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup7;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup8;
        /// <summary>
        /// Bound to "AddVorsatzworte". The constructor binds toggle1 through toggle4 to four "Add…"
        /// fields of the row.
        /// </summary>
        private DevExpress.XtraEditors.ToggleSwitch toggle1;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem8;
        /// <summary>
        /// toggle2, toggle3 and toggle4 are bound to "AddVorname", "AddNamenszusatz" and
        /// "AddNachname".
        /// </summary>
        private DevExpress.XtraEditors.ToggleSwitch toggle2;
        private DevExpress.XtraEditors.ToggleSwitch toggle3;
        private DevExpress.XtraEditors.ToggleSwitch toggle4;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem9;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem10;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem11;
        /// <summary>
        /// Second block. It mirrors the first block's set of editors, layout groups and empty-space
        /// items, but the constructor binds none of them.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl2;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit3;
        private DevExpress.XtraEditors.CheckEdit checkEdit2;
        private DevExpress.XtraEditors.TextEdit textEdit2;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox3;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox4;
        private DevExpress.XtraEditors.SpinEdit spinEdit2;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup9;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup10;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup11;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup12;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup13;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem12;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem13;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup14;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem14;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem15;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup15;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem16;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup16;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem17;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem18;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace4;
        /// <summary>
        /// Third block, with the same editor set and layout shape as the second.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl3;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit5;
        private DevExpress.XtraEditors.CheckEdit checkEdit3;
        private DevExpress.XtraEditors.TextEdit textEdit3;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox5;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox6;
        private DevExpress.XtraEditors.SpinEdit spinEdit3;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit6;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup17;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup18;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace5;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup19;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace6;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup20;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup21;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem19;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem20;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup22;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem21;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem22;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup23;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem23;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup24;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem24;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem25;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace7;
        /// <summary>
        /// Fourth block, again the same editor set and layout shape without bindings.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl4;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit7;
        private DevExpress.XtraEditors.CheckEdit checkEdit4;
        private DevExpress.XtraEditors.TextEdit textEdit4;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox7;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox8;
        private DevExpress.XtraEditors.SpinEdit spinEdit4;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit8;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup25;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup26;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace8;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup27;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace9;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup28;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup29;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem26;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem27;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup30;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem28;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem29;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup31;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem30;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup32;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem31;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem32;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace10;
        /// <summary>
        /// Fifth block. It adds ToggleSwitches before and after the standard editor set, and a
        /// SimpleSeparator that draws a dividing line between layout items.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl5;
        private DevExpress.XtraEditors.ToggleSwitch toggle5;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit9;
        private DevExpress.XtraEditors.CheckEdit checkEdit5;
        private DevExpress.XtraEditors.TextEdit textEdit5;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox9;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox10;
        private DevExpress.XtraEditors.SpinEdit spinEdit5;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit10;
        private DevExpress.XtraEditors.ToggleSwitch toggle6;
        private DevExpress.XtraEditors.ToggleSwitch toggle7;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup33;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup5;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup34;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace11;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup35;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace12;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem33;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem34;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem35;
        /// <summary>
        /// A SimpleSeparator is a thin line item placed between neighbouring layout items.
        /// </summary>
        private DevExpress.XtraLayout.SimpleSeparator separator1;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup36;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup37;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem36;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem37;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup38;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem38;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem39;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup39;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem40;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup40;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem41;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem42;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace13;
        /// <summary>
        /// Sixth block, with the same shape as the fifth: three toggles, the standard editors and
        /// one separator.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl6;
        private DevExpress.XtraEditors.ToggleSwitch toggle8;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit11;
        private DevExpress.XtraEditors.CheckEdit checkEdit6;
        private DevExpress.XtraEditors.TextEdit textEdit6;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox11;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox12;
        private DevExpress.XtraEditors.SpinEdit spinEdit6;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit12;
        private DevExpress.XtraEditors.ToggleSwitch toggle9;
        private DevExpress.XtraEditors.ToggleSwitch toggle10;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup41;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup6;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup42;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace14;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup43;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace15;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem43;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem44;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem45;
        private DevExpress.XtraLayout.SimpleSeparator separator2;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup44;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup45;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem46;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem47;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup46;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem48;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem49;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup47;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem50;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup48;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem51;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem52;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace16;
        /// <summary>
        /// Seventh block, the same shape as the fifth.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl7;
        private DevExpress.XtraEditors.ToggleSwitch toggle11;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit13;
        private DevExpress.XtraEditors.CheckEdit checkEdit7;
        private DevExpress.XtraEditors.TextEdit textEdit7;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox13;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox14;
        private DevExpress.XtraEditors.SpinEdit spinEdit7;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit14;
        private DevExpress.XtraEditors.ToggleSwitch toggle12;
        private DevExpress.XtraEditors.ToggleSwitch toggle13;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup49;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup7;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup50;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace17;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup51;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace18;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem53;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem54;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem55;
        private DevExpress.XtraLayout.SimpleSeparator separator3;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup52;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup53;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem56;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem57;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup54;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem58;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem59;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup55;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem60;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup56;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem61;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem62;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace19;
        /// <summary>
        /// Eighth block, the same shape as the fifth.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl8;
        private DevExpress.XtraEditors.ToggleSwitch toggle14;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit15;
        private DevExpress.XtraEditors.CheckEdit checkEdit8;
        private DevExpress.XtraEditors.TextEdit textEdit8;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox15;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox16;
        private DevExpress.XtraEditors.SpinEdit spinEdit8;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit16;
        private DevExpress.XtraEditors.ToggleSwitch toggle15;
        private DevExpress.XtraEditors.ToggleSwitch toggle16;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup57;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup8;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup58;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace20;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup59;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace21;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem63;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem64;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem65;
        private DevExpress.XtraLayout.SimpleSeparator separator4;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup60;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup61;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem66;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem67;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup62;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem68;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem69;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup63;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem70;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup64;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem71;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem72;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace22;
        /// <summary>
        /// Ninth block, the same shape as the fifth.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl9;
        private DevExpress.XtraEditors.ToggleSwitch toggle17;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit17;
        private DevExpress.XtraEditors.CheckEdit checkEdit9;
        private DevExpress.XtraEditors.TextEdit textEdit9;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox17;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox18;
        private DevExpress.XtraEditors.SpinEdit spinEdit9;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit18;
        private DevExpress.XtraEditors.ToggleSwitch toggle18;
        private DevExpress.XtraEditors.ToggleSwitch toggle19;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup65;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup9;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup66;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace23;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup67;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace24;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem73;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem74;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem75;
        private DevExpress.XtraLayout.SimpleSeparator separator5;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup68;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup69;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem76;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem77;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup70;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem78;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem79;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup71;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem80;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup72;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem81;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem82;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace25;
        /// <summary>
        /// Tenth block, the largest one. It carries ten ToggleSwitches (toggle20 through toggle27,
        /// plus toggle28 declared later) and two separators around the standard editors.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl10;
        private DevExpress.XtraEditors.ToggleSwitch toggle20;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit19;
        private DevExpress.XtraEditors.CheckEdit checkEdit10;
        private DevExpress.XtraEditors.TextEdit textEdit10;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox19;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox20;
        private DevExpress.XtraEditors.SpinEdit spinEdit10;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit20;
        private DevExpress.XtraEditors.ToggleSwitch toggle21;
        private DevExpress.XtraEditors.ToggleSwitch toggle22;
        private DevExpress.XtraEditors.ToggleSwitch toggle23;
        private DevExpress.XtraEditors.ToggleSwitch toggle24;
        private DevExpress.XtraEditors.ToggleSwitch toggle25;
        private DevExpress.XtraEditors.ToggleSwitch toggle26;
        private DevExpress.XtraEditors.ToggleSwitch toggle27;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup73;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup10;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup74;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace26;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup75;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem83;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem84;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem85;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem86;
        private DevExpress.XtraLayout.SimpleSeparator separator6;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem87;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem88;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem89;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem90;
        private DevExpress.XtraLayout.SimpleSeparator separator7;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup76;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup77;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem91;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem92;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup78;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem93;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem94;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup79;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem95;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup80;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem96;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem97;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace27;
        /// <summary>
        /// Declared apart from the tenth block's other toggles, together with its own layout item.
        /// </summary>
        private DevExpress.XtraEditors.ToggleSwitch toggle28;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem98;
        /// <summary>
        /// Eleventh block. Its layout has an extra nested group (layoutGroup83) holding three
        /// items.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl11;
        private DevExpress.XtraEditors.ToggleSwitch toggle29;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit21;
        private DevExpress.XtraEditors.CheckEdit checkEdit11;
        private DevExpress.XtraEditors.TextEdit textEdit11;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox21;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox22;
        private DevExpress.XtraEditors.SpinEdit spinEdit11;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit22;
        private DevExpress.XtraEditors.ToggleSwitch toggle30;
        private DevExpress.XtraEditors.ToggleSwitch toggle31;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup81;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup11;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup82;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup83;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem99;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem100;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem101;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup84;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace28;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup85;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup86;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem102;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem103;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup87;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem104;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem105;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup88;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem106;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup89;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem107;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem108;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace29;
        /// <summary>
        /// Twelfth block. It has two toggles with the standard editors, and its extra toggles
        /// follow at toggle34.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl12;
        private DevExpress.XtraEditors.ToggleSwitch toggle32;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit23;
        private DevExpress.XtraEditors.CheckEdit checkEdit12;
        private DevExpress.XtraEditors.TextEdit textEdit12;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox23;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox24;
        private DevExpress.XtraEditors.SpinEdit spinEdit12;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit24;
        private DevExpress.XtraEditors.ToggleSwitch toggle33;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup90;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup12;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup91;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup92;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem109;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem110;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup93;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace30;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup94;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup95;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem111;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem112;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup96;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem113;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem114;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup97;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem115;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup98;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem116;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem117;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace31;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace32;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup99;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace33;
        /// <summary>
        /// Of these three toggles, the constructor binds toggle35 to "AddANachname" and toggle36 to
        /// "AddAFullname".
        /// </summary>
        private DevExpress.XtraEditors.ToggleSwitch toggle34;
        private DevExpress.XtraEditors.ToggleSwitch toggle35;
        private DevExpress.XtraEditors.ToggleSwitch toggle36;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem118;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem119;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem120;
        /// <summary>
        /// Thirteenth and last block, with the same two-toggle shape as the twelfth.
        /// </summary>
        private DevExpress.XtraLayout.LayoutControl layoutControl13;
        private DevExpress.XtraEditors.ToggleSwitch toggle37;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit25;
        private DevExpress.XtraEditors.CheckEdit checkEdit13;
        private DevExpress.XtraEditors.TextEdit textEdit13;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox25;
        private DevExpress.XtraEditors.ImageComboBoxEdit imageComboBox26;
        private DevExpress.XtraEditors.SpinEdit spinEdit13;
        private DevExpress.XtraEditors.ButtonEdit buttonEdit26;
        private DevExpress.XtraEditors.ToggleSwitch toggle38;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup100;
        private DevExpress.XtraLayout.TabbedControlGroup tabbedGroup13;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup101;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup102;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem121;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem122;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace34;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup103;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace35;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup104;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup105;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem123;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem124;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup106;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem125;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem126;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup107;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem127;
        private DevExpress.XtraLayout.LayoutControlGroup layoutGroup108;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem128;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem129;
        private DevExpress.XtraLayout.EmptySpaceItem emptySpace36;
        private DevExpress.XtraEditors.TextEdit textEdit14;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem130;
        private DevExpress.XtraEditors.LabelControl labelControl1;
        private DevExpress.XtraLayout.LayoutControlItem layoutItem131;
    }
}
