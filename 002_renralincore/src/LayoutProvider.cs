/*
 * Saves and restores DevExpress control layouts and form state per user in the APP_Layouts table,
 * and lets an administrator publish a user's layout as a shared row. Public Load, Save and
 * Transfer overloads build a key of namespace and element and pass it to private workers. The
 * namespace is the override or the full type name of the form, or of a control's nearest parent
 * form. The element is the override, the control's name, or each grid view's own name. Loading
 * feeds the stored text to RestoreLayoutFromStream or an XML-deserialized SerializableFormInfo;
 * saving serializes the same way and upserts the row.
 */
using renralin.core.Models;
using renralin.core.SQL;
using renralin.core.Views;
using renralin.console.shared;
using DevExpress.Utils.Serializing;
using Belrevex.Essentials;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using DevExpress.XtraGrid;
using System.Xml.Serialization;
using DevExpress.XtraGrid.Views.Base;
using renralin.core.Contracts;
using Belrevex.Essentials.Contracts;

namespace renralin.core
{
    /// <summary>
    /// Holds no layout data of its own; each lookup or save opens a fresh connection and data
    /// context and disposes both before returning.
    /// </summary>
    public class LayoutProvider
    {
        private IFramework _framework;

        /// <summary>
        /// Parameterless forms build the framework through Framework.CreateRenralinFramework and
        /// leave OverrideNamespace empty, so keys come from form types.
        /// </summary>
        public LayoutProvider() : this(Framework.CreateRenralinFramework()) { }

        public LayoutProvider(string overridenamespace) : this(overridenamespace, Framework.CreateRenralinFramework()) { }

        public LayoutProvider(IFramework framework) : this(string.Empty, framework)
        {

        }

        public LayoutProvider(string overridenamespace, IFramework framework)
        {
            _framework = framework;
            OverrideNamespace = overridenamespace;
        }

        /// <summary>
        /// Read on each use rather than cached, so every query goes through whatever
        /// ApplicationConnection the framework returns at that moment.
        /// </summary>
        private IConnectionData _connection { get => _framework.ApplicationConnection; }

        /// <summary>
        /// When non-blank, replaces the form-type namespace for every Load, Save and Transfer call
        /// on this instance.
        /// </summary>
        public string OverrideNamespace { get; set; }

        /// <summary>
        /// When non-blank, replaces the control or form name as element for the Form and generic
        /// overloads; grid views ignore it and always use their own names.
        /// </summary>
        public string OverrideElement { get; set; }

        public void LoadLayout(GridControl grid)
        {
            var @namespace = GetNamespace(grid);
            // Each BaseView in the grid's ViewCollection gets its own row under the grid's form
            // namespace, so two grids on one form whose views share a name also share a row.
            var views = grid.ViewCollection.OfType<BaseView>();
            foreach (var item in views)
            {
                var element = item.Name;

                LoadLayout(@namespace, element, item);
            }
        }

        public void LoadLayout(Form form)
        {
            var @namespace = GetNamespace(form);
            var element = GetElement(form);
            LoadLayout(@namespace, element, form);
        }

        public void LoadLayout<T>(T control) where T : IComponent, ISupportXtraSerializer
        {
            var @namespace = GetNamespace(control);
            var element = GetElement(control);
            LoadLayout(@namespace, element, control);
        }

        public void SaveLayout(GridControl grid)
        {
            var @namespace = GetNamespace(grid);

            var views = grid.ViewCollection.OfType<BaseView>();

            foreach (var item in views)
            {
                var element = item.Name;

                SaveLayout(@namespace, element, item);
            }
        }

        public void SaveLayout(Form form)
        {
            var @namespace = GetNamespace(form);
            var element = GetElement(form);
            SaveLayout(@namespace, element, form);
        }

        public void TransferLayout(GridControl grid)
        {
            // Only administrators may publish; for anyone else the call returns without touching
            // the database.
            if (!this._framework.User.Admin)
                return;
            var @namespace = GetNamespace(grid);
            var views = grid.ViewCollection.OfType<BaseView>();
            foreach (var item in views)
            {
                var element = item.Name;
                // Runtime type name of the view, matching what SaveLayout stored for it, because
                // the transfer SQL also matches on TypeName.
                var type = item.GetType().Name;
                TransferLayout(@namespace, element, type);
            }
        }

        public void TransferLayout(Form form)
        {
            if (!this._framework.User.Admin)
                return;
            var @namespace = GetNamespace(form);
            var element = GetElement(form);
            // Literal matches the type name SaveLayout writes for forms.
            var type = "Form";
            TransferLayout(@namespace, element, type);
        }

        public void TransferLayout<T>(T control) where T : IComponent, ISupportXtraSerializer
        {
            if (!this._framework.User.Admin)
                return;
            var @namespace = GetNamespace(control);
            var element = GetElement(control);
            var type = control.GetType().Name;
            TransferLayout(@namespace, element, type);
        }

        private void TransferLayout(string @namespace, string element, string type)
        {
            // A row with an empty User is the shared copy. If both a shared row and the current
            // user's row exist for this namespace, element and type, the shared Layout is
            // overwritten with the user's. Otherwise the user's row, with its date, is inserted
            // again with User set to empty, which inserts nothing when the user has no such row.
            // Example: user 7 saved a GridView layout and no shared row exists yet, so the ELSE
            // branch adds one.
            const string sqlText = @"
if EXISTS(SELECT TOP 1 * FROM APP_Layouts WHERE [Namespace] = @Namespace  AND [Element] = @Element AND [TypeName] = @TypeName AND [User] = '') AND EXISTS(SELECT TOP 1 * FROM APP_Layouts WHERE [Namespace] = @Namespace  AND [Element] = @Element AND [TypeName] = @TypeName AND [User] = @User)
   UPDATE [APP_Layouts] 
   SET [Layout] = (SELECT [Layout] FROM APP_Layouts WHERE [Namespace] = @Namespace  AND [Element] = @Element AND [TypeName] = @TypeName AND [User] = @User)
   WHERE ID = (SELECT TOP 1 ID FROM APP_Layouts WHERE [Namespace] = @Namespace  AND [Element] = @Element AND [TypeName] = @TypeName AND [User] = '')
ELSE
   INSERT INTO [APP_Layouts]  ([User], [Namespace], [Element], [TypeName], [Date], [Layout])
   SELECT '', [Namespace], [Element], [TypeName], [Date], [Layout] FROM [APP_Layouts] WHERE [Namespace] = @Namespace  AND [Element] = @Element AND [TypeName] = @TypeName AND [User] = @User
";
            var par = new Dictionary<string, object>();
            par.Add("@Namespace", @namespace);
            par.Add("@Element", element);
            par.Add("@TypeName", type);
            // The User column holds the id as text, converted the same way as in the LINQ lookups
            // below.
            par.Add("@User", this._framework.User.Id.ToString());
            _framework.ApplicationConnection.ExecuteSQL(sqlText, par);
        }
        public void SaveLayout<T>(T control) where T : IComponent, ISupportXtraSerializer
        {
            var @namespace = GetNamespace(control);
            var element = GetElement(control);
            SaveLayout(@namespace, element, control);
        }

        private void LoadLayout(string @namespace, string element, Form form)
        {
            var data = string.Empty;
            // Two round trips: HasLayout rejects missing or blank rows, and the whitespace check
            // covers an empty GetLayout, so a form without a stored layout keeps its current
            // state.
            if (HasLayout(@namespace, element)) data = GetLayout(@namespace, element);

            if (!string.IsNullOrWhiteSpace(data)) SetLayoutToForm(form, data);
        }

        private void LoadLayout(string @namespace, string element, ISupportXtraSerializer control)
        {
            var data = string.Empty;
            if (HasLayout(@namespace, element)) data = GetLayout(@namespace, element);
            if (!string.IsNullOrWhiteSpace(data)) SetLayoutToControl(control, data);
        }

        private void SaveLayout(string @namespace, string element, ISupportXtraSerializer control)
        {
            var layout = GetLayoutFromControl(control);

            // The runtime type name is stored as TypeName; TransferLayout later matches on this
            // same name.
            var type = control.GetType().Name;

            SetLayout(@namespace, element, type, layout);
        }

        private void SaveLayout(string @namespace, string element, Form form)
        {
            var layout = GetLayoutFromForm(form);

            SetLayout(@namespace, element, "Form", layout);
        }

        /// <summary>
        /// The lookup ignores TypeName, so the first row for this user, namespace and element
        /// counts, whatever type saved it.
        /// </summary>
        private bool HasLayout(string @namespace, string element)
        {
            if (!IsValid(@namespace, element)) return false;

            using (var cn = _connection.CreateConnection())
            using (var db = new applicationDataContext(cn))
            {
                var layout = db.APP_Layouts.FirstOrDefault(f => f.User == _framework.User.Id.ToString() && f.Namespace == @namespace && f.Element == element);
                if (layout == null) return false;
                return !string.IsNullOrWhiteSpace(layout.Layout);
            }
        }

        private string GetLayout(string @namespace, string element)
        {
            if (!IsValid(@namespace, element)) return string.Empty;

            using (var cn = _connection.CreateConnection())
            using (var db = new applicationDataContext(cn))
            {
                var layout = db.APP_Layouts.FirstOrDefault(f => f.User == _framework.User.Id.ToString() && f.Namespace == @namespace && f.Element == element);
                if (layout == null) return string.Empty;
                return layout.Layout;
            }
        }

        /// <summary>
        /// Upsert keyed on user, namespace and element: a new row gets those key columns, and new
        /// and existing rows alike get the local time, the type name and the layout text before a
        /// single SubmitChanges.
        /// </summary>
        private void SetLayout(string @namespace, string element, string type, string layout)
        {
            if (!IsValid(@namespace, element)) return;
            using (var cn = _connection.CreateConnection())
            using (var db = new applicationDataContext(cn))
            {
                var data = db.APP_Layouts.FirstOrDefault(f => f.User == _framework.User.Id.ToString() && f.Namespace == @namespace && f.Element == element);
                if (data == null)
                {
                    data = new renralin.core.SQL.APP_Layouts();
                    data.User = _framework.User.Id.ToString();
                    data.Namespace = @namespace;
                    data.Element = element;
                    db.APP_Layouts.InsertOnSubmit(data);
                }
                data.Date = DateTime.Now;
                data.TypeName = type;
                data.Layout = layout;
                db.SubmitChanges();
            }
        }

        /// <summary>
        /// Rejects blank keys, namespaces over 200 characters and elements over 100. Example: a
        /// 150-character namespace with a 101-character element fails, so loading finds nothing and
        /// saving writes nothing, with no error raised.
        /// </summary>
        private bool IsValid(string @namespace, string element)
        {
            if (string.IsNullOrWhiteSpace(@namespace)) return false;
            if (string.IsNullOrWhiteSpace(element)) return false;
            if (@namespace.Length > 200) return false;
            if (element.Length > 100) return false;
            return true;
        }

        private string GetNamespace(Form form)
        {
            if (!string.IsNullOrWhiteSpace(OverrideNamespace)) return OverrideNamespace;
            return form.GetType().FullName;
        }

        /// <summary>
        /// Used for grids and generic controls; a sender that is not a Control, or has no Form
        /// among its ancestors, yields null, which IsValid rejects.
        /// </summary>
        private string GetNamespace(object sender)
        {
            if (!string.IsNullOrWhiteSpace(OverrideNamespace)) return OverrideNamespace;
            return GetParentForm(sender as Control)?.GetType()?.FullName;
        }

        /// <summary>
        /// Virtual so a subclass can derive element names differently; by default a sender that is
        /// not a Control yields null.
        /// </summary>
        protected virtual string GetElement(object sender)
        {
            if (!string.IsNullOrWhiteSpace(OverrideElement)) return OverrideElement;
            return (sender as Control)?.Name;
        }

        /// <summary>
        /// Walks Parent links upward starting from the control's parent, so a Form passed in is not
        /// itself returned. Example: a grid inside a panel inside Form1 returns Form1 after two
        /// steps.
        /// </summary>
        private Form GetParentForm(Control ctr)
        {
            if (ctr == null) return null;
            if (ctr.Parent is Form) return ctr.Parent as Form;
            return GetParentForm(ctr.Parent);
        }

        private void SetLayoutToControl(ISupportXtraSerializer layout, string data)
        {

            // Turns the stored text back into UTF-8 bytes, the encoding StreamReader assumes by
            // default when GetLayoutFromControl reads the saved stream.
            byte[] dataBytes = Encoding.UTF8.GetBytes(data);
            MemoryStream memoryStream = new MemoryStream(dataBytes);
            layout.RestoreLayoutFromStream(memoryStream);
        }

        private void SetLayoutToForm(Form form, string data)
        {
            // This instance only supplies the type for the serializer; it is replaced by the
            // deserialized object, which is bound to the target form before OnEndDeserializing
            // runs.
            var sr = new SerializableFormInfo(form);

            var serializer = new XmlSerializer(sr.GetType());

            using (var reader = new StringReader(data))
            {
                sr = (SerializableFormInfo)serializer.Deserialize(reader);
                sr.Form = form;
                sr.OnEndDeserializing(string.Empty);
            }
        }

        private string GetLayoutFromControl(ISupportXtraSerializer layout)
        {
            using (Stream stream = new MemoryStream())
            {
                layout.SaveLayoutToStream(stream);

                // SaveLayoutToStream leaves the position at the end; without rewinding, ReadToEnd
                // would return an empty string and that would be saved as the layout.
                stream.Seek(0, SeekOrigin.Begin);

                var reader = new StreamReader(stream);

                return reader.ReadToEnd();
            }
        }

        private string GetLayoutFromForm(Form form)
        {
            var sr = new SerializableFormInfo(form);

            var serializer = new XmlSerializer(sr.GetType());

            using (var stream = new MemoryStream())
            {
                // The reader is created before writing but reads nothing until ReadToEnd, after
                // the position is reset.
                var reader = new StreamReader(stream);

                // Paired with the OnEndDeserializing call in SetLayoutToForm.
                sr.OnStartSerializing();

                serializer.Serialize(stream, sr);

                stream.Position = 0;

                return reader.ReadToEnd();
            }
        }
    }
}
