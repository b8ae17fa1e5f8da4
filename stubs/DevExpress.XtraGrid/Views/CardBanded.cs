// Stand-in for XtraGrid's CardView and banded grid views (DevExpress.XtraGrid.Views.Card,
// .Views.BandedGrid): the program declares them; they show rows the way the grid view does.
using DevExpress.XtraGrid.Views.Base;

namespace DevExpress.XtraGrid.Views.Card {
    public class CardView : ColumnView {
        public CardView() { }
        public CardView(GridControl grid) { GridControl = grid; }
        public string CardCaptionFormat { get; set; } = "";
        public int CardWidth { get; set; } = 200;
        public event RowCellCustomDrawEventHandler CustomDrawCardFieldCaption;
    }
}

namespace DevExpress.XtraGrid.Views.BandedGrid {
    public class BandedGridView : DevExpress.XtraGrid.Views.Grid.GridView {
        public BandedGridView() { }
        public BandedGridView(GridControl grid) { GridControl = grid; }
    }
}
