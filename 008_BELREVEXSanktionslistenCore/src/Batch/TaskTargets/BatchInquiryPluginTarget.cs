using BELREVEX.Sanktionslisten.Core.Plugins;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace BELREVEX.Sanktionslisten.Core.Batch.TaskTargets
{
    /// <summary>
    /// Repräsentiert ein <see cref="IBatchInquiryTarget"/> einer <see cref="IPlugin"/>.
    /// </summary>
    public class BatchInquiryPluginTarget : IBatchInquiryTarget
    {
        private bool _enabled;

        /// <summary>
        /// Name des Plugins, das dieses Ziel angelegt hat.
        /// </summary>
        public string PluginName { get; private set; }
        /// <summary>
        /// GUID des Plugins, dieses Ziel angelegt hat.
        /// </summary>
        public Guid PluginGUID { get; private set; }
        /// <summary>
        /// Gibt an, ob das gesamte Ziel geprüft werden soll
        /// </summary>
        public bool Enabled {
            // With scopes, the target counts as enabled only while at least one scope is enabled,
            // and the stored field is ignored; without scopes, the field decides.
            get {
                if(this.Scopes != null)
                {
                    return this.Scopes.Any(s => s.Enabled);
                }
                else
                {
                    return _enabled;
                }
            }
            set
            {
                if (this.Scopes != null)
                {
                    if (value == true)
                    {
                        // Enabling turns on exactly the scopes whose BatchOptOut is set and turns
                        // all others off.
                        this.Scopes.ForEach(s => s.Enabled = s.BatchOptOut);

                        if (this.Scopes.Any())
                        {
                            // If no scope was switched on by BatchOptOut, the first scope is
                            // enabled so the getter reports true. With an empty list the getter
                            // still reports false.
                            if (this.Scopes.Any(s => s.Enabled) == false)
                            {
                                this.Scopes.FirstOrDefault().Enabled = true;
                            }
                        }
                    }
                    else
                    {
                        this.Scopes.ForEach(s => s.Enabled = false);
                    }
                }
                // The field is always stored, but while Scopes is not null the getter derives the
                // result from the scopes instead.
                _enabled = value;
            }
        }
        /// <summary>
        /// Name des <see cref="IBatchInquiryTarget"/>.
        /// Diese Eigenschaft gibt den Anzeigenamen an.
        /// </summary>
        public string TargetName { get; private set; }
        /// <summary>
        /// Tag wird nicht verwendet.
        /// </summary>
        public string Tag { get; set; }

        /// <summary>
        /// Eindeutige Identifikation für den Bereich
        /// </summary>
        public string TargetID { get; private set; }
        /// <summary>
        /// Gibt die Bereiche an, die unter diesem Ziel aufgelistet und durchsucht werden sollen.
        /// </summary>
        public List<IBatchInquiryTargetScope> Scopes { get; private set; }

        /// <summary>
        /// Gibt an, dass ausgewählte <see cref="Scopes"/> im Suchbereich differenziert auswertbare Einstellungen haben.
        /// Z.B. Listentyp
        /// </summary>
        public bool HasSettings
        {
            get
            {
                if(this.Scopes != null)
                {
                    return this.Scopes.Any(s => s.ScopeSettings != null);
                }
                else
                {
                    return false;
                }
            }
        }

        /// <summary>
        /// Gibt eine ggf. eine Liste der ausgewählten Bereiche wieder.
        /// </summary>
        public string ActiveScopesInfo
        {
            get {

                if(Enabled && Scopes != null)
                {
                    return string.Join(Environment.NewLine, Scopes.Where(s => s.Enabled).Select(s => s.DisplayName));
                }
                else
                {
                    return string.Empty;
                }
            }
        }

        /// <summary>
        /// TargetName is first taken from the plugin name and then overwritten by the target's own
        /// name.
        /// </summary>
        internal BatchInquiryPluginTarget(IPlugin plugin, IBatchInquiryTarget target)
        {
            this.TargetName = plugin.Name;
            this.PluginGUID = plugin.PluginGUID;
            this.PluginName = plugin.Name;
            TargetID = target.TargetID;
            this.TargetName = target.TargetName;
            this.Tag = target.Tag;
            cloneScopesFromTarget(target);
        }

        internal BatchInquiryPluginTarget(BatchInquiryPluginTarget copyBase)
        {
            this.TargetName = copyBase.TargetName;
            this.PluginGUID = copyBase.PluginGUID;
            this.PluginName = copyBase.PluginName;
            TargetID = copyBase.TargetID;
            this.TargetName = copyBase.TargetName;
            this.Tag = copyBase.Tag;
            cloneScopesFromTarget(copyBase);
        }

        private void cloneScopesFromTarget(IBatchInquiryTarget c)
        {
            if (c.Scopes != null)
            {
                // Scopes stays null when the source has none, which the other members treat as a
                // target without sub-areas.
                this.Scopes = new List<IBatchInquiryTargetScope>();
                foreach (var s in c.Scopes)
                {
                    // Each scope is cloned, so enabling or configuring this target does not change
                    // the source's scopes.
                    this.Scopes.Add(s.Clone());
                }
            }
        }
        /// <summary>
        /// Serialisiert das <see cref="BatchInquiryPluginTarget"/> Objekt aus XML, überschreibt die enthaltenen Parameter.
        /// </summary>
        /// <param name="xml">Das <see cref="XElement"/> welches mit <see cref="ToXml()"/> serialisiert wurde.</param>
        internal void ReadXmlAndApply(XElement xml)
        {
            // Before reading, every scope is switched off, so only the scopes listed in the XML
            // can end up enabled.
            _enabled = true;
            if(this.Scopes != null)
            {
                this.Scopes.ForEach(s => s.Enabled = false);
            }


            if (xml.Element(nameof(Scopes)) != null && this.Scopes != null)
            {
                foreach (var sxml in xml.Element(nameof(Scopes))?.Elements())
                {
                    // XML elements are matched to scopes by name; unknown names are skipped and
                    // the first match wins.
                    var inq = this.Scopes.Where(s => s.Name == sxml.Name.LocalName).FirstOrDefault();

                    if(inq != null)
                    {
                        if (sxml.Attribute(nameof(inq.Enabled)) != null)
                        {
                            // Convert.ToBoolean accepts "True"/"False" as written by scopeToXml
                            // and throws on other text.
                            inq.Enabled = Convert.ToBoolean(sxml.Attribute(nameof(inq.Enabled)).Value);
                        }
                        else
                        {
                            // A listed scope without an Enabled attribute falls back to its
                            // BatchOptOut value.
                            inq.Enabled = inq.BatchOptOut;
                        }
                        if (inq.Enabled && inq.ScopeSettings != null)
                        {
                            // Settings are read only for scopes that are enabled, which matches
                            // scopeToXml writing them only for those scopes.
                            inq.ScopeSettings.FromXml(sxml);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Serialisiert das Objekt in XML
        /// </summary>
        /// <returns></returns>
        internal XElement ToXml()
        {
            // The element names "Scopes", "Enabled" and the scope names must stay as
            // ReadXmlAndApply expects them. PluginName and TargetID are written here but are not
            // read back by ReadXmlAndApply.
            return new XElement(nameof(BatchInquiryPluginTarget),
                new XElement(nameof(PluginName), this.PluginName),
                new XElement("TargetID", this.TargetID),
                new XElement("Scopes", this.Scopes?.Select(s => this.scopeToXml(s))));
        }

        private XElement scopeToXml(IBatchInquiryTargetScope s)
        {
            // The scope name becomes the element name, so it must be a valid XML name.
            XElement x = new XElement(s.Name, new XAttribute("Enabled", s.Enabled.ToString()));
            if (s.Enabled && s.ScopeSettings != null)
            {
                // Descendants flattens all nested levels of the settings XML into direct children
                // of the scope element, and the settings root element itself is dropped.
                foreach (var sx in s.ScopeSettings.ToXml().Descendants())
                {
                    x.Add(sx);
                }
            }
            return x;
        }
    }
}
