/*
 * Menu entry with section, name and path elements, a read-only Path, form and command keys, an
 * image string, and delegates that create or show a form.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;

namespace renralin.core.Contracts
{
    public interface IMenuEntry
    {
        string Section { get; set; }
        string Name { get; set; }

        List<string> PathElements { get; set; }

        string Path { get; }

        string FormKey { get; set; }

        string CommandKey { get; set; }

        string Image { get; set; }

        Func<Form> CreateForm { get; }
        Action ShowForm { get; }
    }
}
