/*
 * Holds the state of one graph element as plain properties: a Rectangle, a float point, a
 * highlight Color and a byte row and column, with no logic tying them together.
 */
using System.Drawing;

namespace TorneRel.Windows.Forms.PE_PBVZoneAnalysis
{
    public class clsGraph
    {
        private Rectangle oRect;
        private float opX;
        private float opY;
        /// <summary>
        /// Until assigned, this stays default(Color), which equals Color.Empty.
        /// </summary>
        private Color oHighlightColor;
        /// <summary>
        /// Row and Col are bytes, so only 0 to 255 fit; a larger int must be cast and wraps in an
        /// unchecked context.
        /// </summary>
        private byte oRow;
        private byte oCol;

        public Color HighlightColor
        {
            set
            {
                oHighlightColor = value;
            }
            get
            {
                return oHighlightColor;
            }
        }

        public byte Row
        {
            set
            {
                oRow = value;
            }
            get
            {
                return oRow;
            }
        }

        public byte Col
        {
            set
            {
                oCol = value;
            }
            get
            {
                return oCol;
            }
        }

        public float pX
        {
            set
            {
                opX = value;
            }
            get
            {
                return opX;
            }
        }

        public float pY
        {
            set
            {
                opY = value;
            }
            get
            {
                return opY;
            }
        }

        /// <summary>
        /// Rectangle is a value type, so the getter returns a copy; edit that copy and set Rect
        /// again.
        /// </summary>
        public Rectangle Rect
        {
            set
            {
                oRect = value;
            }
            get
            {
                return oRect;
            }
        }
    }
}
