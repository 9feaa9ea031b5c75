/*
 * Converts a list of HR API connection settings to and from XML. ToXml writes one Connection
 * element per HRApisettings inside a Connections element. FromXML looks for Connections as a child
 * of the element it is given, so the output of ToXml must be wrapped in a parent element before it
 * can be read back. Reading is tolerant for the filter text and the flag fields, which go through
 * the two private helpers. It is strict for the other fields, which must be present and well
 * formed.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Linq;

namespace Belrevex.HR.Core.Models
{
    public class HRApiConnectionContainer
    {
        /// <summary>
        /// Starts as an empty list, so ToXml on a new container yields an empty Connections
        /// element.
        /// </summary>
        private List<HRApisettings> data = new List<HRApisettings>();
        public List<HRApisettings> Data { get => data; set => data = value; }

        /// <summary>
        /// Password is written in its stored, encrypted form.
        /// </summary>
        public XElement ToXml()
        {
            return new XElement("Connections",
                Data.Select(c => new XElement("Connection", new XElement("ID", c.Id)
                    , new XElement("Active", c.Active)
                    , new XElement("Database", c.Database)
                    , new XElement("DatabaseKey", c.DatabaseKey)
                    , new XElement("Designation", c.Designation)
                    , new XElement("Index", c.Index)
                    , new XElement("Mandant", c.Mandant)
                    , new XElement("MandantId", c.MandantId)
                    , new XElement("Password", c.Password)
                    , new XElement("URL", c.URL)
                    , new XElement("User", c.User)
                    , new XElement("AddFullname", c.AddFullname)
                    , new XElement("AddNachname", c.AddNachname)
                    , new XElement("AddNamenszusatz", c.AddNamenszusatz)
                    , new XElement("AddVorname", c.AddVorname)
                    , new XElement("AddVorsatzworte", c.AddVorsatzworte)
                    , new XElement("AddAVorname", c.AddAVorname)
                    , new XElement("AddANachname", c.AddANachname)
                    , new XElement("AddAFullname", c.AddAFullname)
                    , new XElement("AFilter", c.AFilter)
                )));
        }

        public static HRApiConnectionContainer FromXML(XElement element)
        {
            if (element.HasElements)
            {

                // Only a direct child named Connections counts here. Passing the Connections
                // element itself falls through to the empty result.
                if (element.Elements().Any(d => d.Name == "Connections"))
                {
                    var resultingelements = element.Element("Connections").Elements();


                    if (resultingelements.Any())
                    {
                        return new HRApiConnectionContainer
                        {
                            Data = resultingelements.Select(e =>
                            {

                                // Flags missing from the XML read as false, which overrides the
                                // true defaults HRApisettings gives several Add fields. The other
                                // fields are read directly: a missing element throws a
                                // NullReferenceException, and non-numeric Index or MandantId text
                                // throws a FormatException, which aborts the whole load.
                                var result = new HRApisettings
                                {
                                    AFilter = GetStringForConnections(e, "AFilter"),
                                    AddFullname = GetBooleanForConnections(e, "AddFullname"),
                                    AddNachname = GetBooleanForConnections(e, "AddNachname"),
                                    AddNamenszusatz = GetBooleanForConnections(e, "AddNamenszusatz"),
                                    AddVorname = GetBooleanForConnections(e, "AddVorname"),
                                    AddVorsatzworte = GetBooleanForConnections(e, "AddVorsatzworte"),
                                    AddAVorname = GetBooleanForConnections(e, "AddAVorname"),
                                    AddANachname = GetBooleanForConnections(e, "AddANachname"),
                                    AddAFullname = GetBooleanForConnections(e, "AddAFullname"),
                                    Active = GetBooleanForConnections(e, "Active"),
                                    Database = e.Element("Database").Value,
                                    DatabaseKey = e.Element("DatabaseKey").Value,
                                    Designation = e.Element("Designation").Value,
                                    Index = int.Parse(e.Element("Index").Value),
                                    Mandant = e.Element("Mandant").Value,
                                    MandantId = short.Parse(e.Element("MandantId").Value),
                                    Password = e.Element("Password").Value,
                                    URL = e.Element("URL").Value,
                                    User = e.Element("User").Value,
                                };
                                // An absent, empty or malformed ID gets a new Guid, so such
                                // entries receive a different Id each time they are loaded.
                                if (string.IsNullOrEmpty(e.Element("ID")?.Value) || !Guid.TryParse(e.Element("ID")?.Value, out _))
                                {
                                    result.Id = Guid.NewGuid();
                                }
                                else
                                {
                                    result.Id = Guid.Parse(e.Element("ID").Value);
                                }
                                return result;
                            })
                            .ToList()
                        };
                    }
                }
            }
            // Reached when the element has no children, has no Connections child, or its
            // Connections element is empty.
            return new HRApiConnectionContainer();
        }

        /// <summary>
        /// Returns false for a missing element, for blank text, or for text that bool.TryParse
        /// rejects. TryParse accepts true and false in any letter case, which covers the lowercase
        /// text ToXml writes. Any exception is swallowed and also yields false.
        /// </summary>
        private static bool GetBooleanForConnections(XElement c, string name)
        {
            try
            {
                if (c.HasElements && c.Elements().Any(d => d.Name == name))
                {

                    var value = c.Element(name).Value;
                    if (value == null)
                    {
                        return false;
                    }
                    if (string.IsNullOrWhiteSpace(value))
                    {
                        return false;
                    }
                    if (bool.TryParse(value, out var resultvalue))
                    {
                        return resultvalue;
                    }

                }
            }
            catch { }
            return false;
        }

        /// <summary>
        /// Returns the element text unchanged, surrounding spaces included, unless the element is
        /// missing or its text is empty or whitespace; then it returns an empty string. For example
        /// "  abc " stays as it is, while "   " becomes empty.
        /// </summary>
        private static string GetStringForConnections(XElement c, string name)
        {
            try
            {
                if (c.HasElements && c.Elements().Any(d => d.Name == name))
                {

                    string value = c.Element(name).Value;
                    if (value == null)
                    {
                        return string.Empty;
                    }
                    if (string.IsNullOrWhiteSpace(value))
                    {
                        return string.Empty;
                    }

                    return value;

                }
            }
            catch { }
            return string.Empty;
        }
    }
}
