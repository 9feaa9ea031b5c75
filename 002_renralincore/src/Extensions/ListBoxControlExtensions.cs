/*
 * Fills a DevExpress ListBoxControl with KeyTextPair items and reads their keys back. By default
 * the add methods clear the list first, unless clearlist is false. The getters only recognise
 * items that are KeyTextPair of exactly the requested T. Reading with a different T than was used
 * for adding therefore yields default or empty results rather than an error.
 */
using System.Collections.Generic;
using System.Linq;
using renralin.core.Models;
using DevExpress.XtraEditors;


namespace renralin.core.Extensions
{
    public static class ListBoxControlExtensions
    {
        /// <summary>
        /// Clears by default, so repeated calls of this overload leave only the last item in the
        /// list.
        /// </summary>
        public static void AddItem<T>(this ListBoxControl control, T key, string value) => AddItem(control, key, value, true);

        public static void AddItem<T>(this ListBoxControl control, T key, string value, bool clearlist)
        {
            if (clearlist)
                control.Items.Clear();

            control.Items.Add(new KeyTextPair<T>(key, value));
        }

        public static void AddItems<T>(this ListBoxControl control, IDictionary<T, string> data) => AddItems(control, data, true);

        public static void AddItems<T>(this ListBoxControl control, IDictionary<T, string> data, bool clearlist)
        {
            if (clearlist)
                control.Items.Clear();

            // With clearing on, null data leaves an empty list; with clearing off, the list stays
            // unchanged.
            if (data == null)
                return;

            foreach (var e in data)
                control.Items.Add(new KeyTextPair<T>(e.Key, e.Value));
        }

        public static T GetSelectedItem<T>(this ListBoxControl control)
        {
            // No selection gives default, which is null for reference types and 0 for int keys.
            if (control.SelectedItem == null) return default;

            // An item of another type, such as a KeyTextPair<int> read with T as string, also
            // gives default.
            return control.SelectedItem is not KeyTextPair<T> selected ? default : selected.Key;
        }

        public static List<T> GetSelectedItems<T>(this ListBoxControl control)
        {
            var selected = control.SelectedItems;

            // An empty selection returns a new empty list, never null.
            if (selected == null || selected.Count == 0) return new List<T>();

            var liste = new List<T>();

            foreach (var i in selected)
            {
                // Items of other types are skipped, so the result can be shorter than the
                // selection.
                if (i is KeyTextPair<T> pair)
                    liste.Add(pair.Key);
            }

            return liste;
        }

        /// <summary>
        /// Returns every KeyTextPair of type T, selected or not; an empty list gives an empty
        /// dictionary, and a duplicate key makes ToDictionary throw.
        /// </summary>
        public static Dictionary<T, string> GetAllItems<T>(this ListBoxControl control)
        {
            if (control.Items.Count == 0) return new Dictionary<T, string>();

            // OfType drops plain strings and pairs built with a different T before the dictionary
            // is built.
            var auswahl = control.Items.OfType<KeyTextPair<T>>();

            return auswahl.ToDictionary(k => k.Key, v => v.Text);
        }
    }
}
