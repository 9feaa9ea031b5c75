/*
 * Describes a button by id, index, title and SVG image, flags whether it belongs in the button bar
 * or the menu, nests child buttons, and takes click, enter, move and leave events as standard
 * handlers.
 */
using System;
using System.Collections.Generic;
using DevExpress.Utils.Svg;

namespace renralin.core.Contracts
{
    public interface IAbxControlButton
    {
        Guid Id { get; }

        int Index { get; }

        string Title { get; }

        SvgImage Image { get; }

        bool ForButtonBar { get; }

        bool ForMenu { get; }

        List<IAbxControlButton> ChildButtons { get; }

        void Click(object sender, EventArgs e);

        void Enter(object sender, EventArgs e);

        void Move(object sender, EventArgs e);

        void Leave(object sender, EventArgs e);
    }
}
