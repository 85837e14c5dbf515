/*
 * Names the four rectangle sides as bit flags that combine with |, plus All for all four, and
 * converts a sub-item Position to its own side or the opposite side.
 */
using System.Windows.Forms;
using System.Xml.Serialization;
using System.Resources;
namespace DorteRix.Controls.Bars
{
	internal class RectangleEdge
	{
		public const int Top       = 1;
		public const int Bottom    = 2;
		public const int Left      = 4;
		public const int Right     = 8;
		public const int All       = 15;
		public const int UndefinedSide = (int)-1;

		public RectangleEdge()
		{
		}
        public static int ExcludeSide(int side)
        {
            // Checked first because ~(-1) is 0, which would exclude every side.
            if (side == UndefinedSide)
            {
                return All;
            }
            // Clears only the given bits: Left (4) gives 15 & ~4 = 11, meaning Top, Bottom and
            // Right.
            return All & (~side);
        }
		public static int SubItemPositionToOppositeSide(Position subItemPosition)
		{
			// A Position outside the four cases returns UndefinedSide.
			int result = UndefinedSide;
			switch(subItemPosition)
			{
				case Position.Top:
					result = RectangleEdge.Bottom;
					break;
				case Position.Bottom:
					result = RectangleEdge.Top;
					break;
				case Position.Left:
					result = RectangleEdge.Right;
					break;
				case Position.Right:
					result = RectangleEdge.Left;
					break;
			}
			return result;
		}
		public static int SubItemPositionToSide(Position subItemPosition)
		{
			int result = UndefinedSide;
			switch(subItemPosition)
			{
				case Position.Top:
					result = RectangleEdge.Top;
					break;
				case Position.Bottom:
					result = RectangleEdge.Bottom;
					break;
				case Position.Left:
					result = RectangleEdge.Left;
					break;
				case Position.Right:
					result = RectangleEdge.Right;
					break;
			}
			return result;
		}
	}
}
