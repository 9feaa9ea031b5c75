/*
 * Models a menu entry placed under a section, which defaults to "Tools", with an optional chain of
 * path elements, and builds a backslash-separated Path from those elements plus Name. The shorter
 * constructors all delegate to the three-argument one. That constructor keeps the default section
 * when the given one is blank, and adds a path element only when it is non-blank.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using renralin.core.Contracts;

namespace renralin.core.Models
{
    public class MenuEntry : IMenuEntry
    {
        public string Section { get; set; } = "Tools";
        public List<string> PathElements { get; set; } = new List<string>();

        public MenuEntry()
        {
           
        } 
        public MenuEntry(string name)
            : this(string.Empty, string.Empty, name)
        {
               
        }

        public MenuEntry(string section, string name)
            : this(section, string.Empty, name)
        {
            
        }

        public MenuEntry(string section, string path, string name)
        {
            Name = name;
            if (!string.IsNullOrWhiteSpace(section))
                Section = section;
            if(!string.IsNullOrWhiteSpace(path))
                PathElements.Add(path);
        }

        public string Name { get; set; }

        public string Path {
            get
            {
                // Backslashes inside elements and Name become forward slashes so that only
                // separators use backslash, and blank elements are skipped; for example, elements
                // ["A\B", " "] with Name "X" give \A/B\X.
                return ((PathElements == null || PathElements.Count == 0)
                    ? "\\" + Name.Replace("\\", "/")
                    : "\\"  +
                      string.Join("\\",
                          PathElements
                          .Where(e => !string.IsNullOrWhiteSpace(e))
                          .Select(f => f.Replace("\\", "/"))) + "\\" + Name.Replace("\\", "/"));
            }
        }

        public string FormKey { get; set; }

        public string CommandKey { get; set; }

        private string image;

        /// <summary>
        /// The setter stores the raw value, and only reads replace spaces with %20, so "my
        /// icon.png" is returned as "my%20icon.png".
        /// </summary>
        public string Image { get => !string.IsNullOrWhiteSpace(image) && image.Contains(" ") ? image.Replace(" ", "%20") : image; set => image = value; }

        public Func<System.Windows.Forms.Form> CreateForm { get; set; }
        public Action ShowForm { get; set; }
    }
}
