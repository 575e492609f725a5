using System.Windows.Forms;

namespace SyreLix
{
    /// <summary>
    /// A ListView that paints through a buffer, so it does not flicker while its rows change.
    /// </summary>
    public class ListViewNF : ListView
    {
        public ListViewNF()
        {
            SetStyle(ControlStyles.OptimizedDoubleBuffer | ControlStyles.AllPaintingInWmPaint, true);
        }
    }
}
