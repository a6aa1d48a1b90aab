// Stand-in for Microsoft.VisualBasic.PowerPacks (ShapeContainer, Shape, LineShape), which is not to be had here.
// Only the members that the rotor program (MelviLorNet) and the logger's bandmap (AlleRelNet) call: a container control
// that draws the line shapes it holds, behind its parent's other controls.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.VisualBasic.PowerPacks
{
    public class ShapeContainer : UserControl
    {
        public ShapeContainer()
        {
            Shapes = new ShapeCollection(this);
            SetStyle(ControlStyles.UserPaint | ControlStyles.AllPaintingInWmPaint | ControlStyles.OptimizedDoubleBuffer | ControlStyles.ResizeRedraw, true);
        }

        public ShapeCollection Shapes { get; private set; }

        private Control host;

        // The shapes lie under their parent's other controls, also those added later (the bandmap's
        // spot labels): the container stays at the back of the parent's z-order.
        protected override void OnParentChanged(EventArgs e)
        {
            if (host != null) host.ControlAdded -= SiblingAdded;
            host = Parent;
            if (host != null) { host.ControlAdded += SiblingAdded; SendToBack(); }
            base.OnParentChanged(e);
        }

        private void SiblingAdded(object sender, ControlEventArgs e)
        {
            if (e.Control != this) SendToBack();
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            foreach (Shape s in Shapes)
                if (s.Visible) s.Draw(e.Graphics);
        }
    }

    public sealed class ShapeCollection : IEnumerable, IDisposable
    {
        private readonly ShapeContainer owner;
        private readonly List<Shape> items = new List<Shape>();

        internal ShapeCollection(ShapeContainer owner) { this.owner = owner; }

        public int Count { get { return items.Count; } }

        public void Add(Shape value)
        {
            items.Add(value);
            value.Parent = owner;
            owner.Invalidate();
        }

        public void AddRange(Shape[] shapes)
        {
            foreach (Shape s in shapes) Add(s);
        }

        public void Remove(Shape value)
        {
            if (items.Remove(value)) { value.Parent = null; owner.Invalidate(); }
        }

        public void Clear()
        {
            foreach (Shape s in items) s.Parent = null;
            items.Clear();
            owner.Invalidate();
        }

        public IEnumerator GetEnumerator() { return items.ToArray().GetEnumerator(); }

        public void Dispose()
        {
            foreach (Shape s in items.ToArray()) s.Dispose();
            items.Clear();
        }
    }

    public abstract class Shape : IDisposable
    {
        private Color borderColor = SystemColors.ControlText;
        private int borderWidth = 1;
        private bool visible = true;

        public string Name { get; set; }
        public ShapeContainer Parent { get; set; }
        public Color BorderColor { get { return borderColor; } set { borderColor = value; Changed(); } }
        public int BorderWidth { get { return borderWidth; } set { borderWidth = value; Changed(); } }
        public bool Visible { get { return visible; } set { visible = value; Changed(); } }

        protected void Changed()
        {
            if (Parent != null && !Parent.IsDisposed) Parent.Invalidate();
        }

        internal abstract void Draw(Graphics g);

        public void Dispose()
        {
            if (Parent != null && !Parent.IsDisposed) Parent.Shapes.Remove(this);
            Parent = null;
        }
    }

    public class LineShape : Shape
    {
        private int x1, y1, x2, y2;

        public int X1 { get { return x1; } set { x1 = value; Changed(); } }
        public int Y1 { get { return y1; } set { y1 = value; Changed(); } }
        public int X2 { get { return x2; } set { x2 = value; Changed(); } }
        public int Y2 { get { return y2; } set { y2 = value; Changed(); } }

        internal override void Draw(Graphics g)
        {
            using (Pen p = new Pen(BorderColor, BorderWidth))
                g.DrawLine(p, x1, y1, x2, y2);
        }
    }
}
