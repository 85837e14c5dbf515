using System.Drawing;

namespace DorteRix.Controls.Bars
{
    /// <summary>
    /// A drag started on a graphics item: Start when the mouse has moved far enough, Update on
    /// each move, End on release and Cancel when the drag is abandoned. Paint draws its feedback
    /// over the bar.
    /// </summary>
    internal interface IDragBehavior
    {
        void Start(IGraphicsItem graphicsItem, Point mouseLocation);
        void Update(Point mouseLocation);
        void End();
        void Cancel();
        void Paint(Graphics graphics, Rectangle clipRectangle);
    }
}
