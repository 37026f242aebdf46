/*
 * Carries three double values, two float coordinate pairs, four int edges and a Rectangle between
 * callers as plain get/set properties, with no validation, computation or required call order.
 * Each setter stores its value unchanged, and every field reads as zero, or as an empty rectangle,
 * until it is assigned.
 */
using System.Drawing;

namespace TorneRel.Windows.Forms.PE_PBVZoneAnalysis
{
    public class clsAnalysis
    {
        private double PE_Zone;
        private double Percent_PE;
        private double Price_Fore;
        /// <summary>
        /// pX1/pY1 and pX2/pY2 form two independent points; nothing checks or orders them, so the
        /// first point may lie right of or below the second.
        /// </summary>
        private float opX1;
        private float opY1;
        private float opX2;
        private float opY2;
        /// <summary>
        /// The four edge values are stored apart from oRect, and setting one never updates the
        /// other, so a caller that uses both must keep them consistent itself.
        /// </summary>
        private int oLeft;
        private int oRight;
        private int oTop;
        private int oBottom;
        private Rectangle oRect;

        public double PE_Zone_p
        {
            set
            {
                PE_Zone = value;
            }
            get
            {
                return PE_Zone;
            }
        }

        /// <summary>
        /// This property reads and writes the Percent_PE field; no separate high value is kept.
        /// </summary>
        public double High_Percent_PE
        {
            set
            {
                Percent_PE = value;
            }
            get
            {
                return Percent_PE;
            }
        }

        public double Price_Fore_p
        {
            set
            {
                Price_Fore = value;
            }
            get
            {
                return Price_Fore;
            }
        }

        public float pX1
        {
            set
            {
                opX1 = value;
            }
            get
            {
                return opX1;
            }
        }

        public float pY1
        {
            set
            {
                opY1 = value;
            }
            get
            {
                return opY1;
            }
        }

        public float pX2
        {
            set
            {
                opX2 = value;
            }
            get
            {
                return opX2;
            }
        }

        public float pY2
        {
            set
            {
                opY2 = value;
            }
            get
            {
                return opY2;
            }
        }

        public int Bottom
        {
            set
            {
                oBottom = value;
            }
            get
            {
                return oBottom;
            }
        }

        public int Top
        {
            set
            {
                oTop = value;
            }
            get
            {
                return oTop;
            }
        }

        public int Right
        {
            set
            {
                oRight = value;
            }
            get
            {
                return oRight;
            }
        }

        public int Left
        {
            set
            {
                oLeft = value;
            }
            get
            {
                return oLeft;
            }
        }

        /// <summary>
        /// Rectangle is a struct, so changing a member of the returned Rect alters only a copy;
        /// assign a whole new Rectangle to update the stored one.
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
