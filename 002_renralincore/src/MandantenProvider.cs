/*
 * Chooses the active Mandant from the Sage 100 table KHKMandanten, reading each Mandant number
 * with its Wert for rows whose Eigenschaft equals 1. It skips the dialog when there is a single
 * choice.
 */
using renralin.core.Models;
using renralin.core.Views;
using renralin.console.shared;
using Belrevex.Essentials;
using Belrevex.Essentials.Models;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using renralin.core.Contracts;
using Belrevex.Essentials.Contracts;

namespace renralin.core
{
    public class  MandantenProvider
    {
        private IFramework _framework;

        public MandantenProvider() => this._framework = Framework.CreateRenralinFramework();

        public MandantenProvider(IFramework framework) => this._framework = framework;

        /// <summary>
        /// Queries go to the Sage 100 connection, not the application connection LayoutProvider
        /// uses.
        /// </summary>
        private IConnectionData _connectionSage => this._framework.Sage100Connection;

        /// <summary>
        /// Returns null when no rows come back or the user cancels. A single row is returned
        /// without any dialog. With two or more rows, MandanteSelector lists them and its selection
        /// becomes the result.
        /// </summary>
        public CoreMandant SelectMandant()
        {
            var query = new SqlQuery("SELECT [Mandant], [Wert] FROM KHKMandanten WHERE [Eigenschaft] = @Eigenschaft", ("@Eigenschaft", (short)1));

            Dictionary<short, string> mandanten = this._connectionSage.GetDictionary<short, string>(query);

            if (mandanten == null || mandanten.Count == 0)
                return null;
            else if (mandanten.Count == 1)
                return new CoreMandant(mandanten.First().Key, mandanten.First().Value);
            else
            {
                using (MandanteSelector f = new MandanteSelector(mandanten))
                {
                    if (f.ShowDialog() == DialogResult.OK)
                    {
                        return new CoreMandant(f.SelectedMandant, f.SelectedText);
                    }
                    else
                        return null;
                }
            }
        }
    }
}
