/*
 * A DevExpress form whose controls, size and skin are set in InitializeComponent.
 */
namespace BELREVEX.Sanktionslisten.HR.Plugin.Views {
    public partial class __zz__DX_Dialog : DevExpress.XtraEditors.XtraForm {
        public __zz__DX_Dialog() {
            InitializeComponent();
        }
    }
}
