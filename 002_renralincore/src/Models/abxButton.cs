using System;
using System.Collections.Generic;
using DevExpress.Utils.Svg;
using renralin.core.Contracts;

namespace renralin.core.Models
{
    /// <summary>
    /// Base of the buttons a wrapped view shows on the button bar or in the menu; a plugin's button
    /// overrides the events it handles.
    /// </summary>
    public abstract class abxButton : IAbxControlButton
    {
        public abstract Guid Id { get; set; }

        public abstract int Index { get; set; }

        public abstract string Title { get; set; }

        public virtual SvgImage Image { get; set; }

        public abstract bool ForButtonBar { get; set; }

        public abstract bool ForMenu { get; set; }

        public virtual List<IAbxControlButton> ChildButtons { get; } = new List<IAbxControlButton>();

        public virtual void Click(object sender, EventArgs e) { }

        public virtual void Enter(object sender, EventArgs e) { }

        public virtual void Move(object sender, EventArgs e) { }

        public virtual void Leave(object sender, EventArgs e) { }
    }
}
