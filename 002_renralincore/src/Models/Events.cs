/*
 * Declares two delegate types, each taking only EventArgs and returning nothing.
 */
using System;

namespace renralin.core.Models
{
    public delegate void FrameworkClosing(EventArgs e);

    public delegate void Initialize(EventArgs e);
}
