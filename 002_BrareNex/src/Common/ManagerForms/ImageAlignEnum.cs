/*
 * Int-backed image placements: values 0 to 8 form a three-by-three grid of alignments, and values
 * 9 to 12 are further modes.
 */
namespace BrareNex.Common.ManagerForms
{
    public enum ImageAlignEnum
    {
        LeftTop = 0,
        LeftCenter = 1,
        LeftBottom = 2,
        CenterTop = 3,
        CenterCenter = 4,
        CenterBottom = 5,
        RightTop = 6,
        RightCenter = 7,
        RightBottom = 8,

        Scale = 9,
        Stretch = 10,
        Tile = 11,
        Hide = 12
    }
}
