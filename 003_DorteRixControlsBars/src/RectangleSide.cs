// The side flags are read under this name as well; it is the same class as RectangleEdge.
global using RectangleSide = DorteRix.Controls.Bars.RectangleEdge;
