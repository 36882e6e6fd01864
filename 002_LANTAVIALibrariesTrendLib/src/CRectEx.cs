#region Using...

using System;
using System.Drawing;

#endregion

namespace LANTAVIA.Libraries.TrendLib
{
    /// <summary>
    /// Summary description for CRectEx.
    /// </summary>
    public class CRectEx
    {
        private Rectangle m_Rectangle = new Rectangle();
        public static readonly Rectangle Empty;
        #region Public Methods

        public bool PtInRect(Point p)
        {
            bool bX = false;
            bool bY = false;
            if (p.X >= this.X && p.X < this.X + this.Width)
            {
                bX = true;
            }

            if (p.Y >= this.Y && p.Y < this.Y + this.Height)
            {
                bY = true;
            }

            return (bX && bY);
        }

        public void SetRectEmpty()
        {
        }

        public void CopyRect(CRectEx srcRect)
        {
            m_Rectangle = srcRect.CloneAsRectangle();
        }

        public void CopyRect( Rectangle srcRect )
        {
            m_Rectangle = new Rectangle(srcRect.Location, srcRect.Size);
        }
        /// <summary>
        /// return top left point
        /// </summary>
        /// <returns></returns>
        public Point TopLeft()
        {
            return new Point(this.X, this.Y);
        }
        /// <summary>
        /// return bottom right point
        /// </summary>
        /// <returns></returns>
        public Point BottomRight()
        {
            return new Point(this.X + this.Width, this.Y + this.Height);
        }

        public void DeflateRect(int x, int y)
        {
            Left	+=	x;
            Right   -= x;
            Top		+=	y;
            Bottom  -= y;
        }

        public void DeflateRect(int leftDef, int topDef, int rightDef, int bottomDef)
        {
            Left    += leftDef;
            Right   -= rightDef;
            Top     += topDef;
            Bottom  -= bottomDef;
        }

        public Rectangle CloneAsRectangle()
        {
            return new Rectangle(m_Rectangle.X, m_Rectangle.Y, m_Rectangle.Width, m_Rectangle.Height);
        }

        /// <summary>
        /// Returns a duplicate copy of the current <see cref="CRectEx"/>.
        /// </summary>
        /// <returns>A duplicate copy of the current <see cref="CRectEx"/>.</returns>
        public CRectEx Clone()
        {
            return new CRectEx(this);
        }

        #endregion

        #region Constructors

        /// <summary>
        /// Initializes a new instance of the <see cref="CRectEx"/> class with all coordinates set to zero.
        /// </summary>
        public CRectEx()
        {
            m_Rectangle = new Rectangle(0,0,0,0);
        }

        public CRectEx(int l, int t, int r, int b)
        {
            m_Rectangle = new Rectangle(0,0,0,0);
            m_Rectangle.X		= l;
            m_Rectangle.Y		= t;
            m_Rectangle.Width	= r-l;
            m_Rectangle.Height	= b-t;
        }

        public CRectEx(double l, double t, double r, double b)
        {
            m_Rectangle = new Rectangle(0,0,0,0);
            m_Rectangle.X = (int)Math.Round(l, MidpointRounding.AwayFromZero);
            m_Rectangle.Y = (int)Math.Round(t, MidpointRounding.AwayFromZero);
            m_Rectangle.Width = (int)Math.Round(r - l, MidpointRounding.AwayFromZero);
            m_Rectangle.Height = (int)Math.Round(b - t, MidpointRounding.AwayFromZero);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CRectEx"/> class with the specified existing <see cref="CRectEx"/>.
        /// </summary>
        /// <param name="rectEx">An existing <see cref="CRectEx"/> to initialize this instance with.</param>
        public CRectEx( CRectEx rectEx )
        {
            int iLeft = rectEx.Left;
            int iTop = rectEx.Top;
            int iWidth = rectEx.Width;
            int iHeight = rectEx.Height;
            m_Rectangle = new Rectangle( iLeft, iTop, iWidth, iHeight);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CRectEx"/> class with the specified location and size.
        /// </summary>
        /// <param name="location">The location of the top-left corner of the rectangle.</param>
        /// <param name="size">The width and height of the rectangle.</param>
        public CRectEx(Point location, Size size)
        {
            m_Rectangle = new Rectangle(location, size);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="CRectEx"/> class with the specified coordinates.
        /// </summary>
        /// <param name="rect">The <see cref="Rectangle"/> to be converted to a <see cref="CRectEx"/>.</param>
        public CRectEx(Rectangle rect)
        {
            int iLeft = rect.Left;
            int iTop = rect.Top;
            int iWidth = rect.Width;
            int iHeight = rect.Height;
            m_Rectangle = new Rectangle(iLeft, iTop, iWidth, iHeight);

        }
        #endregion

        bool ConvertFromRectangle(Rectangle srcRect)
        {
            return false;
        }

        bool ConvertToRectangle(ref Rectangle dstRect)
        {
            return false;
        }

        public void Normalize(ref Rectangle rect)
        {
            if (rect.Left > rect.Right)
            {
                rect.X      = rect.Right;
                rect.Width  = Math.Abs(rect.Width);
            }
            if (rect.Top > rect.Bottom)
            {
                rect.Y      = rect.Bottom;
                rect.Height = Math.Abs(rect.Height);
            }
        }

        public void MoveTo(Rectangle rect)
        {
            this.Offset(rect.Left,rect.Top);
        }

        public void MoveTo(Point point)
        {
            this.Offset(point.X - this.Left, point.Y - this.Top);
        }

        public void MoveToXY(int x, int y)
        {
            this.Offset(x - this.Left, y - this.Top);
        }

        public void MoveCenter(Point center)
        {
            MoveTo(new Point(center.X-Width/2, center.Y-Height/2));
        }

        public void MirrorHoriz(int x)
        {
            this.Offset(-x,0);
            int iTemp	= this.Left;
            this.Left	= -this.Right;
            this.Right	= -iTemp;
            this.Offset(x,0);
        }

        public void MirrorVert(int y)
        {
            this.Offset(0,-y);
            int iTemp	= this.Top;
            this.Top	= -this.Bottom;
            this.Bottom = -iTemp;
            this.Offset(0,y);
        }

        public void RotateTrans(int angle, int x, int y)
        {
            C90Matrix c90Matrix = new C90Matrix(angle);
            Rectangle rect = new Rectangle();
            Point p1 = c90Matrix.Rotate(this.TopLeft());
            Point p2 = c90Matrix.Rotate(this.BottomRight());
            rect.X		= p1.X;
            rect.Y      = p1.Y;
            rect.Width  = p2.X-p1.X;
            rect.Height = p2.Y-p1.Y;
            rect.Offset(x,y);
            Normalize(ref rect);
            m_Rectangle = new Rectangle(rect.X,rect.Y,rect.Width,rect.Height);
        }

        public void Rotate(Point center, int angle)
        {
            this.Offset(-center.X,-center.Y);
            RotateTrans(angle, center.X, center.Y);
        }

        public void MoveToOrigin()
        {
            this.Offset(-this.Left,-this.Top);
        }

        public CRectEx GetRectOrigin()
        {
            CRectEx r = this.Clone();
            r.MoveToOrigin();
            return r.Clone();
        }

        public bool PtInRectBound(Point point)
        {
            if ((point.X >= this.Left ) && (point.X <= this.Right) && (point.Y >= this.Top) && (point.Y <= this.Bottom))
            {
                return true;
            }
            else
            {
                return false;
            }
        }

        public Point Capture(Point point)
        {
            Point newPoint = point;
            newPoint.X = point.X;
            if (point.X > this.Right)
            {
                newPoint.X = this.Right;
            }
            else if (point.X < this.Left)
            {
                newPoint.X = this.Left;
            }
            if (point.Y > this.Bottom)
            {
                newPoint.Y = this.Bottom;
            }
            else if (point.Y < this.Top)
            {
                newPoint.Y = this.Top;
            }
            return newPoint;
        }

        public void SwapTopLeft()
        {
            int iTemp   = this.Top;
            this.Top    = this.Left;
            this.Left   = iTemp;
        }

        public void SwapBottomRight()
        {
            int iTemp   = this.Bottom;
            this.Bottom = this.Right;
            this.Right  = iTemp;
        }


        public void FastRotateRect(Rectangle rect)
        {
            int iTemp   = rect.Width - (this.Left + this.Width);
            int iTemp1  = this.Top;
            int iTemp2  = this.Width;
            int iTemp3  = this.Height;
            this.Top    = iTemp;
            this.Left   = iTemp1;
            this.Bottom = this.Top + iTemp2;
            this.Right  = this.Left + iTemp3;
        }

        #region Properties

        /// <summary>
        /// Gets or sets the y-coordinate of the bottom edge of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The y-coordinate of the bottom edge of the <see cref="CRectEx"/>.The default is 0.</value>
        public int Bottom
        {
            get
            {
                return m_Rectangle.Bottom;
            }
            set
            {
                this.m_Rectangle = new Rectangle(this.Left, this.Top, this.Width, (value-this.Top));
            }
        }

        /// <summary>
        /// Gets or sets the height of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The height of the <see cref="CRectEx"/>. The default is 0.</value>
        public int Height
        {
            get
            {
                return m_Rectangle.Height;
            }
            set
            {
                m_Rectangle.Height = value;
            }
        }

        /// <summary>
        /// Gets a value indicating whether this <see cref="CRectEx"/>is empty.
        /// </summary>
        /// <value>This property returns <paramref name="true"/> if this rectangle is empty; otherwise, <paramref name="false"/>. The default is true.</value>
        public bool IsEmpty
        {
            get
            {
                return m_Rectangle.IsEmpty;
            }
        }
        /// <summary>
        ///  Gets or sets the x-coordinate of the left edge of the <see cref="CRectEx" />.
        /// </summary>
        /// <value>The x-coordinate of the left edge of the <see cref="CRectEx" />.The default is 0.</value>
        public int Left
        {
            get
            {
                return m_Rectangle.Left;
            }
            set
            {
                this.m_Rectangle = new Rectangle(value,this.Top,(this.Right-value),this.Height);
            }
        }

        public Point Location
        {
            get
            {
                return m_Rectangle.Location;
            }
            set
            {
                m_Rectangle.Location = value;
            }
        }

        /// <summary>
        /// Gets or sets the x-coordinate of the right edge of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The x-coordinate of the right edge of the <see cref="CRectEx"/>.The default is 0.</value>
        public int Right
        {
            get
            {
                return m_Rectangle.Right;
            }
            set
            {
                this.m_Rectangle = new Rectangle(this.Left,this.Top,(value-this.Left),this.Height);
            }
        }


        public Size Size
        {
            get
            {
                return m_Rectangle.Size;
            }
            set
            {
                m_Rectangle.Size = value;
            }
        }

        /// <summary>
        /// Gets or sets the y-coordinate of the top edge of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The y-coordinate of the top edge of the <see cref="CRectEx"/>.The default is 0.</value>
        public int Top
        {
            get
            {
                return m_Rectangle.Top;
            }
            set
            {
                this.m_Rectangle = new Rectangle(this.Left,value,this.Width,(this.Bottom-value));
            }
        }

        /// <summary>
        /// Gets or sets the width of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The width of the <see cref="CRectEx"/> . The default is 0.</value>
        public int Width
        {
            get
            {
                return m_Rectangle.Width;
            }
            set
            {
                m_Rectangle.Width = value;
            }
        }
        /// <summary>
        /// Gets or sets the x-coordinate of the top-left corner of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value> The x-coordinate of the top-left corner of the <see cref="CRectEx"/>.The default is 0.</value>
        public int X
        {
            get
            {
                return m_Rectangle.X;
            }
            set
            {
                m_Rectangle.X = value;
            }
        }

        /// <summary>
        /// Gets or sets the y-coordinate of the top-left corner of the <see cref="CRectEx"/>.
        /// </summary>
        /// <value>The y-coordinate of the top-left corner of the <see cref="CRectEx"/>.The default is 0.</value>
        public int Y
        {
            get
            {
                return m_Rectangle.Y;
            }
            set
            {
                m_Rectangle.Y = value;
            }
        }
        #endregion

        #region Static - Public Methods

        /// <summary>
        /// Converts the specified <see cref="RectangleF"/> structure to a <see cref="Rectangle "/>
        /// structure by rounding the <see cref="RectangleF"/> values up to the next integer values.
        /// </summary>
        /// <param name="value">The <see cref="RectangleF "/> value to be rounded up.</param>
        /// <returns>The this method returns the <see cref="Rectangle"/> value this
        /// method creates by rounding up the X, Y, width, and height properties of
        /// the specified<see cref="RectangleF"/> value to the next integer.</returns>
        public static Rectangle Ceiling(RectangleF value)
        {
            return Rectangle.Ceiling(value);
        }

        /// <summary>
        /// Determines whether the specified <see cref="Point"/> is contained
        /// within the rectangular region defined by this <see cref="CRectEx"/>.
        /// </summary>
        /// <param name="pt">The <see cref="Point"/> to be tested.</param>
        /// <returns>This method returns <paramref name="true"/> if the point specified
        ///  by the <paramref name="pt"/> parameter is contained within this <see cref="CRectEx"/>;
        ///  otherwise, <paramref name="false"/>.</returns>
        public bool Contains(Point pt)
        {
            return m_Rectangle.Contains(pt);
        }

        public bool Contains(Rectangle rect)
        {
            return m_Rectangle.Contains(rect);
        }

        /// <summary>
        /// Determines whether the specified point is contained
        /// within the rectangular region defined by this <see cref="CRectEx"/>.
        /// </summary>
        /// <param name="x">The x-coordinate of the point to be tested.</param>
        /// <param name="y">The y-coordinate of the point to be tested.</param>
        /// <returns>This method returns <paramref name="true"/> if the point defined
        ///  by <paramref name="x"/> and <paramref name="y"/> is contained within this
        ///  <see cref="CRectEx"/>; otherwise, <paramref name="false"/>.</returns>
        public bool Contains(int x, int y)
        {
            return m_Rectangle.Contains(x,y);
        }

        public override bool Equals(object obj)
        {
            CRectEx other = obj as CRectEx;
            if (other != null)
            {
                return m_Rectangle.Equals(other.m_Rectangle);
            }
            return m_Rectangle.Equals(obj);
        }

        public static Rectangle FromLTRB(int left, int top, int right, int bottom)
        {
            return Rectangle.FromLTRB(left,top,right,bottom);
        }

        public override int GetHashCode()
        {
            return m_Rectangle.GetHashCode();
        }

        /// <summary>
        /// Inflates this <see cref="CRectEx"/> by the specified amount.
        /// </summary>
        /// <param name="size">The amount to inflate this rectangle.</param>
        public void Inflate(Size size)
        {
            m_Rectangle.Inflate(size);
        }

        /// <summary>
        /// Inflates this <see cref="CRectEx"/> by the specified amount.
        /// </summary>
        /// <param name="width">The amount to inflate this <see cref="CRectEx"/> horizontally.</param>
        /// <param name="height">The amount to inflate this <see cref="CRectEx"/> vertically.</param>
        public void Inflate(int width,int height)
        {
            m_Rectangle.Inflate(width,height);
        }

        /// <summary>
        /// Creates and returns an inflated copy of the specified <see cref="Rectangle"/>. The
        /// copy is inflated by the specified amount. The original rectangle remains
        /// unmodified.
        /// </summary>
        /// <param name="rect">The <see cref="Rectangle"/> with which to start.
        /// This rectangle is not modified.</param>
        /// <param name="x">The amount to inflate the <see cref="Rectangle"/>
        ///  horizontally.</param>
        /// <param name="y">The amount to inflate the <see cref="Rectangle"/>
        /// vertically.</param>
        /// <returns>The inflated <see cref="Rectangle"/>.</returns>
        public static Rectangle Inflate(Rectangle rect,int x,int y)
        {
            return Rectangle.Inflate(rect,x,y);
        }

        /// <summary>
        /// Replaces this  <see cref="CRectEx"/> with the intersection of itself and
        /// the specified Rectangle.
        /// </summary>
        /// <param name="rect">The <see cref="Rectangle"/> with which to intersect.</param>
        public void Intersect(Rectangle rect)
        {
            m_Rectangle.Intersect(rect);
        }

        /// <summary>
        /// Returns a third <see cref="Rectangle"/> structure that represents the
        /// intersection of two other <see cref="Rectangle"/> structures. If there
        /// is no intersection, an empty <see cref="Rectangle"/> is returned.
        /// </summary>
        /// <param name="a">A rectangle to intersect.</param>
        /// <param name="b">A rectangle to intersect.</param>
        /// <returns>A Rectangle that represents the intersection of
        ///  <paramref name="a"/> and <paramref name="b"/>.</returns>
        public static Rectangle Intersect(Rectangle a,Rectangle b)
        {
            return Rectangle.Intersect(a,b);
        }

        /// <summary>
        ///  Determines if this <see cref="CRectEx"/> intersects with <paramref name="rect"/>.
        /// </summary>
        /// <param name="rect">The rectangle to test.</param>
        /// <returns>This method returns <paramref name="true"/> if there is any
        ///  intersection, otherwise <paramref name="false"/>.</returns>
        public bool IntersectsWith(Rectangle rect)
        {
            return m_Rectangle.IntersectsWith(rect);
        }

        /// <summary>
        /// Adjusts the location of this <see cref="CRectEx"/> by the specified amount.
        /// This method offsets the location of this <see cref="CRectEx"/>, it does not
        /// change the width or height of this <see cref="CRectEx"/>.
        /// </summary>
        /// <param name="pos">The amount to offset the location.</param>
        public void Offset(Point pos)
        {
            m_Rectangle.Offset(pos);
        }

        /// <summary>
        ///  Adjusts the location of this <see cref="CRectEx"/> by the specified amount.
        ///  This method offsets the location of this <see cref="CRectEx"/>, it
        ///  does not change the width or height of this <see cref="CRectEx"/>.
        /// </summary>
        /// <param name="x">Amount to offset the location horizontally.</param>
        /// <param name="y">Amount to offset the location vertically.</param>
        public void Offset(int x, int y)
        {
            m_Rectangle.Offset(x,y);
        }

        /// <summary>
        /// Converts the specified <see cref="RectangleF"/> to a <see cref="Rectangle"/> by rounding
        /// the <see cref="RectangleF"/> values to the nearest integer values.
        /// </summary>
        /// <param name="value">The <see cref="RectangleF"/> value to be rounded.</param>
        /// <returns>This method returns a <see cref="Rectangle"/>.</returns>
        public static Rectangle Round(RectangleF value)
        {
            return Rectangle.Round(value);
        }

        public override string ToString()
        {
            return m_Rectangle.ToString();
        }

        /// <summary>
        ///  Converts the specified <see cref="RectangleF"/> to a <see cref="Rectangle"/> by truncating
        ///  the <see cref="RectangleF"/> values.
        /// </summary>
        /// <param name="value">The <see cref="RectangleF"/> value to be truncated.</param>
        /// <returns>This method returns a <see cref="Rectangle"/> value that is the truncated
        /// value of the specified <see cref="RectangleF"/> value.</returns>
        public static Rectangle Truncate(RectangleF value)
        {
            return Rectangle.Truncate(value);
        }

        public static Rectangle Union(Rectangle a,Rectangle b)
        {
            return Rectangle.Union(a,b);
        }
        #endregion

    }
}
