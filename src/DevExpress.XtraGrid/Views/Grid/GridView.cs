/*
 * Backs the grid view's design-time and layout-serialized settings: the option groups, clamped
 * size and text properties, and the deprecated flag properties that map old flag values onto those
 * option groups while loading. Most setters bring the value into its allowed range, return early
 * if nothing changed, and only then call LayoutChanged, so repeated assignments cost no relayout.
 * Read-only state queries are all derived from the single State value. SynchronizeData and
 * SynchronizeVisual copy settings from another view inside paired Begin/End calls held open by
 * finally blocks. LeftCoord and TopRowIndex clamp scroll positions against the current ViewInfo
 * and RowCount.
 */
using System;
using System.Drawing;
using System.Drawing.Design;
using System.ComponentModel;
using DevExpress.XtraGrid.Views.Base;
using DevExpress.XtraGrid.Views.Base.ViewInfo;
using DevExpress.XtraGrid.Views.Grid.Handler;
using DevExpress.XtraGrid.Columns;
using DevExpress.XtraGrid.Views.Grid.Customization;
using DevExpress.Utils.Serializing;
using DevExpress.Utils;
using DevExpress.Data;

namespace DevExpress.XtraGrid.Views.Grid {
	public partial class GridView : ColumnView, IGridDesignTime, IDataControllerRelationSupport, IDataControllerValidationSupport {
		/// <summary>
		/// Follows the component-model ShouldSerializeX convention: the designer and the layout
		/// serializer write OptionsBehavior only when the option object reports, via
		/// ShouldSerializeCore, that it differs from its defaults. The sibling methods below work
		/// the same way for their option groups.
		/// </summary>
		internal bool ShouldSerializeOptionsBehavior() { return OptionsBehavior.ShouldSerializeCore(this); }
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's behavior options.")]
		public GridOptionsBehavior OptionsBehavior { get { return base.OptionsBehavior as GridOptionsBehavior; } }
		bool ShouldSerializeOptionsHint() { return OptionsHint.ShouldSerializeCore(this); }
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's hint options.")]
		public GridOptionsHint OptionsHint { get { return _optionsHint; } }
		bool ShouldSerializeOptionsDetail() {return OptionsDetail.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's master-detail options.")]
		public GridOptionsDetail OptionsDetail { get {return _optionsDetail;} }
		bool ShouldSerializeOptionsCustomization() { return OptionsCustomization.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options),DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's customization options.")]
		public GridOptionsCustomization OptionsCustomization { get {return _optionsCustomization;} }
		bool ShouldSerializeOptionsNavigation() { return OptionsNavigation.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Category(CategoryName.Options), Description("Gets options regarding cell navigation.")]
		public GridOptionsNavigation OptionsNavigation { get {return _optionsNavigation;} }
		bool ShouldSerializeOptionsSelection() { return OptionsSelection.ShouldSerializeCore(this); }
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's selection options.")]
		public new GridOptionsSelection OptionsSelection { get { return base.OptionsSelection as GridOptionsSelection; } }
		bool ShouldSerializeOptionsView() { return OptionsView.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's display options.")]
		[DevExpress.Utils.Serializing.XtraSerializablePropertyId(4)]
		public new GridOptionsView OptionsView { get { return base.OptionsView as GridOptionsView; } }
		bool ShouldSerializeOptionsMenu() { return OptionsMenu.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's menu options.")]
		public GridOptionsMenu OptionsMenu { get {return _optionsMenu;} }
		bool ShouldSerializeOptionsPrint() { return OptionsPrint.ShouldSerializeCore(this);}
		[DevExpress.Utils.Serializing.XtraSerializableProperty(DevExpress.Utils.Serializing.XtraSerializationVisibility.Content, DevExpress.Utils.Serializing.XtraSerializationFlags.DefaultValue), Category(CategoryName.Options), DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Description("Provides access to the view's printing options.")]
		public GridOptionsPrint OptionsPrint { get {return _optionsPrint;} }
		/// <summary>
		/// Clamped to the range 1 to 12, so for example 0 becomes 1 and 20 becomes 12. Only a real
		/// change triggers a relayout.
		/// </summary>
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(2), Description("Gets or sets the width of frozen panel separators.")]
		public virtual int FixedLineWidth {
			get { return fixedLineWidth; }
			set {
				if(value < 1) value = 1;
				if(value > 12) value = 12;
				if(FixedLineWidth == value) return;
				fixedLineWidth = value; 
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the width of the row indicator panel.")]
		public virtual int IndicatorWidth {
			get { return indicatorWidth; }
			set {
				if(value < 4) value = -1;
				if(IndicatorWidth == value) return;
				indicatorWidth = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the column header row height.")]
		public virtual int ColumnPanelRowHeight {
			get { return columnPanelRowHeight; }
			set {
				if(value < -1) value = -1;
				if(ColumnPanelRowHeight == value) return;
				columnPanelRowHeight = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(0), Description("Gets or sets the distance between rows.")]
		public virtual int RowSeparatorHeight {
			get { return rowSeparatorHeight; }
			set {
				if(value < 0) value = 0;
				if(value > 100) value = 100;
				if(RowSeparatorHeight == value) return;
				rowSeparatorHeight = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the height of the  view footer.")]
		public virtual int FooterPanelHeight {
			get { return footerPanelHeight; }
			set {
				if(value < -1) value = -1;
				if(FooterPanelHeight == value) return;
				footerPanelHeight = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Behavior), DefaultValue(ScrollVisibility.Auto), 
		Description("Gets or sets a value specifying when the horizontal scrollbar should be displayed. ")]
		public ScrollVisibility HorzScrollVisibility {
			get { return horzScrollVisibility; }
			set {
				if(HorzScrollVisibility == value) return;
				horzScrollVisibility = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Behavior), DefaultValue(ScrollVisibility.Auto),
		Description("Gets or sets a value specifying when the view's vertical scrollbar is visible.")]
		public ScrollVisibility VertScrollVisibility {
			get { return vertScrollVisibility; }
			set {
				if(VertScrollVisibility == value) return;
				vertScrollVisibility = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the height of cells within data rows.")]
		public int RowHeight {
			get { return rowHeight; }
			set {
				if(value < 0) value = -1;
				if(RowHeight != value) {
					rowHeight = value;
					LayoutChanged();
				}
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the height of group rows.")]
		public int GroupRowHeight {
			get { return groupRowHeight; }
			set {
				if(value < 0) value = -1;
				if(value > 100) value = 100;
				if(GroupRowHeight != value) {
					groupRowHeight = value;
					LayoutChanged();
				}
			}
		}
		[Obsolete("The Customization form can be resized at runtime. Use the CustomizationFormBounds property to specify the size of the form, in pixels."), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), EditorBrowsable(EditorBrowsableState.Never)]
		public int CustomizationRowCount { get { return 7; } set { } }
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue("{0}: [#image]{1} {2}"), Description("Gets or sets the text pattern for group rows."), Localizable(true)]
		public string GroupFormat {
			get { return groupFormat; }
			set {
				if(GroupFormat != value) {
					groupFormat = value;
					LayoutChanged();
				}
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(""), Description("Gets or sets the name of the child level whose grouping state is displayed by the joined group panel."), Localizable(true)] 
		public string ChildGridLevelName {
			get { return childGridLevelName; }
			set {
				if(ChildGridLevelName == value) return;
				childGridLevelName = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(""), Description("Gets or sets the field whose values are displayed within the vertical scrollbar's tooltip."), Localizable(true),
		TypeConverter("DevExpress.XtraGrid.TypeConverters.FieldNameTypeConverter, DevExpress.XtraGrid3.Design")]
		public string VertScrollTipFieldName {
			get { return vertScrollTipFieldName; }
			set {
				if(value == null) value = "";
				if(VertScrollTipFieldName == value) return;
				vertScrollTipFieldName = value;
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(""), Description("Gets or sets the name of the field whose values are displayed within preview sections."), Localizable(true),
		TypeConverter("DevExpress.XtraGrid.TypeConverters.FieldNameTypeConverter, DevExpress.XtraGrid3.Design")]
		public string PreviewFieldName {
			get { return previewFieldName; }
			set {
				if(value == null) value = "";
				if(PreviewFieldName == value) return;
				previewFieldName = value;
				previewFieldHandle = -1;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(""), Description("Gets or sets the text displayed within the group panel."), Localizable(true)]
		public string GroupPanelText {
			get { return groupPanelText; }
			set {
				if(GroupPanelText == value) return;
				groupPanelText = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(""), Description("Gets or sets the text displayed within the new item row."), Localizable(true)]
		public string NewItemRowText {
			get { return newItemRowText; }
			set {
				if(NewItemRowText == value) return;
				newItemRowText = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(GroupFooterShowMode.VisibleIfExpanded), Description("Gets or sets which groups display footers.")]
		public GroupFooterShowMode GroupFooterShowMode {
			get { return groupFooterShowMode; }
			set {
				if(value == GroupFooterShowMode) return;
				groupFooterShowMode = value;
				LayoutChanged();
			}
		}
		[XtraSerializableProperty(), Category(CategoryName.Appearance), DefaultValue(-1), Description("Gets or sets the number of text lines within preview sections.")]
		public int PreviewLineCount {
			get { return previewLineCount; }
			set {
				if(value < 1) value = -1;
				if(previewLineCount != value) {
					previewLineCount = value;
					LayoutChanged();
				}
			}
		}
		[Obsolete("You must use the OptionsBehavior, OptionsNavigation, OptionsDetail, OptionsSelection, OptionsCustomization properties instead"), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public BehaviorOptionsFlags BehaviorOptions {
			get { return BehaviorOptionsFlags.None; }
			set {
				if(!IsLoading) return;
				OptionsBehavior.ConvertFromFlags(value);
				OptionsView.RowAutoHeight = (value & BehaviorOptionsFlags.RowAutoHeight) != 0;
				OptionsSelection.MultiSelect = (value & BehaviorOptionsFlags.MultiSelect) != 0;
				OptionsDetail.ConvertFromFlags(value);
				OptionsNavigation.ConvertFromFlags(value);
				OptionsCustomization.ConvertFromFlags(value);
			}
		}
		[Obsolete("You must use the OptionsPrint property instead"), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public PrintOptionsFlags PrintOptions {
			get { return PrintOptionsFlags.None; }
			set {
				if(!IsLoading) return;
				OptionsPrint.ConvertFromFlags(value);
			}
		}
		[Obsolete("You must use the OptionsView property instead"), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public ViewOptionsFlags ViewOptions {
			get { return ViewOptionsFlags.None; }
			set {
				if(!IsLoading) return;
				OptionsView.ConvertFromFlags(value);
			}
		}
		[Obsolete("You must use the OptionsMenu property instead"), Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public MenuOptionsFlags MenuOptions {
			get { return MenuOptionsFlags.None; }
			set {
				if(!IsLoading) return;
				OptionsMenu.ConvertFromFlags(value);
			}
		}
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Content), Editor("DevExpress.XtraGrid.Utils.GridStylesEditor, DevExpress.XtraGrid3.Design", typeof(UITypeEditor)), Category(CategoryName.Appearance), Browsable(false)]
		public override ViewStyles ViewStyles { get { return viewStyles; } }
		[XtraSerializableProperty(), DefaultValue(-1), Category(CategoryName.Behavior), Description("Gets or sets the number of data rows whose contents are processed to apply best fit to columns.")]
		public int BestFitMaxRowCount {
			get { return bestFitMaxRowCount; }
			set {
				if(value < 0) value = -1;
				bestFitMaxRowCount = value;
			}
		}
		[Browsable(false)]
		public override bool IsDefaultState { get { return State == GridState.Normal; } }
		[Browsable(false)]
		public override bool IsDraggingState {
			get {
				return State == GridState.ColumnDragging;
			}
		}
		[Browsable(false)]
		public override bool IsSizingState { get { return State == GridState.ColumnSizing || State == GridState.RowDetailSizing || State == GridState.RowSizing; } }
		[Browsable(false)]
		public override bool IsEditing { get { return State == GridState.Editing; } }
		/// <summary>
		/// The bounds are serialized only after they have been set to a non-empty rectangle.
		/// </summary>
		bool ShouldSerializeCustomizationFormBounds() { return !CustomizationFormBounds.IsEmpty; }
		[Browsable(false), XtraSerializableProperty()]
		public Rectangle CustomizationFormBounds {
			get { return customizationFormBounds; }
			set {
				// A width below 200 or a height below 100 is stored as 0, but the minimum size is
				// used when computing the location. For example, (10,10,150,300) is stored with
				// width 0 and height 300, and its location is computed for a 200x300 size.
				// Rectangle.Empty skips this block entirely.
				if(value != Rectangle.Empty) {
					Size size = value.Size;
					if(value.Width < 200) value.Width = 0; 
					if(value.Height < 100) value.Height = 0; 
					size.Width = Math.Max(200, value.Width);
					size.Height = Math.Max(100, value.Height);
					value.Location = DevExpress.Utils.ControlUtils.CalcLocation(value.Location, value.Location, size);
				}
				if(CustomizationFormBounds == value) return;
				customizationFormBounds = value;
				// If a customization form is open, a stored 0 width or height is replaced by that
				// form's current size before the bounds are applied, so a too-small side keeps the
				// form's existing dimension.
				if(CustomizationForm != null && !value.IsEmpty) {
					if(value.Width == 0) value.Width = CustomizationForm.Bounds.Width;
					if(value.Height == 0) value.Height = CustomizationForm.Bounds.Height;
					CustomizationForm.Bounds = value;
				}
			}
		}
		[Browsable(false)]
		public CustomizationForm CustomizationForm { get { return customizationForm; } }
		[DefaultValue(0), Category(CategoryName.Behavior), Description("Gets or sets the value indicating which detail level is processed by default.")]
		public virtual int DefaultRelationIndex {
			get { return defaultRelationIndex; }
			set {
				if(value < 0) value = 0;
				if(DefaultRelationIndex == value) return;
				defaultRelationIndex = value;
				LayoutChanged();
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override object EditingValue {
			get {
				// Returns null unless the view is in the Editing state and an active editor
				// exists. The setter does not apply that check and always passes the value to the
				// base.
				if(!IsEditing || ActiveEditor == null) return null;
				return base.EditingValue;
			}
			set {
				base.EditingValue = value;
			}
		}
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public override GridColumn FocusedColumn { 
			get { return fFocusedColumn; } 
			set {
				// The editor is closed before the field changes so that it is not left open on the
				// old column. The previous column's cell is refreshed only if that column still
				// belongs to a view. The new column's cell is refreshed next, and the change
				// notification is raised last.
				if(FocusedColumn == value) return;
				GridColumn prevFocusedColumn = fFocusedColumn;
				CloseEditor();
				fFocusedColumn = value;
				if(value != null) MakeColumnVisible(value);
				if(prevFocusedColumn != null && prevFocusedColumn.View != null) 
					UpdateCellViewInfo(FocusedRowHandle, prevFocusedColumn, BaseViewInfo.EmptyPoint);
				UpdateCellViewInfo(FocusedRowHandle, fFocusedColumn, BaseViewInfo.EmptyPoint);
				DoFocusedColumnChanged(prevFocusedColumn, FocusedColumn);
			} 
		}
		/// <summary>
		/// SynchronizeData copies data-related settings from another view. Sorting and
		/// synchronization stay suspended throughout, and the total summary is held in update mode
		/// with lockSummary raised. If viewSource is not a GridView, the base data is still copied
		/// but GroupSummary is not. An early return still passes through both finally blocks.
		/// </summary>
		public override void SynchronizeData(BaseView viewSource) {
			if(viewSource == null) return;
			BeginSynchronization();
			BeginSort();
			try {
				lockSummary ++;
				TotalSummary.BeginUpdate();
				try {
					base.SynchronizeData(viewSource);
					GridView source = viewSource as GridView;
					if(source == null) return;
					GroupSummary.Assign(source.GroupSummary);
				}
				finally {
					// CancelUpdate ends the update without its own refresh. SynchronizeSummary
					// runs only after lockSummary has been decremented, so the summaries are
					// recomputed once, under the normal lock state.
					TotalSummary.CancelUpdate();
					lockSummary --;
					SynchronizeSummary();
				}
			}
			finally {
				EndSort();
				EndSynchronization();
			}
		}
		/// <summary>
		/// SynchronizeVisual copies visual settings from another view. All changes are batched
		/// inside BeginUpdate/EndUpdate, so the view is refreshed once. Grid-specific properties
		/// are copied only when the source is also a GridView.
		/// </summary>
		public override void SynchronizeVisual(BaseView viewSource) {
			if(viewSource == null) return;
			BeginSynchronization();
			BeginUpdate();
			try {
				base.SynchronizeVisual(viewSource);
				GridView source = viewSource as GridView;
				if(source == null) return;
				SyncGridProperties(source);
			}
			finally {
				EndUpdate();
				EndSynchronization();
			}
		}
		[Browsable(false)]
		public bool IsShowDetailButtons { get { return OptionsDetail.EnableMasterViewMode && OptionsView.ShowDetailButtons && GetDetailInfo(InvalidRowHandle, true) != null; } }
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public int LeftCoord { 
			get { 
				if(OptionsView.ColumnAutoWidth) return 0;
				return leftCoord; 
			} 
			set { 
				if(value > CalcHScrollRange() - ViewInfo.ViewRects.ColumnPanelWidth)
					value = CalcHScrollRange() - ViewInfo.ViewRects.ColumnPanelWidth;
				if(value < 0 || OptionsView.ColumnAutoWidth) value = 0;
				if(LeftCoord != value) {
					CloseEditor();
					leftCoord = value;
					DoLeftCoordChanged();
				}
			} 
		}
		[Browsable(false)]
		public virtual int LevelIndent {
			get {
				if(ViewInfo == null) return 14;
				return ViewInfo.PlusMinusButtonSize.Width + 8;
			}
		}
		[Browsable(false)]
		public GridColumn PressedColumn { get { return State == GridState.ColumnDown ? ((GridHandler)Handler).DownPointHitInfo.Column : null; } }
		[Browsable(false)]
		public virtual int PreviewIndent { get { return 20; } }
		[Browsable(false), DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
		public GroupSummarySortInfoCollection GroupSummarySortInfo { get { return groupSummarySortInfo; } }
		[DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden), Browsable(false)]
		public int TopRowIndex { 
			get { return topRowIndex; } 
			set {
				if(value >= RowCount) value = RowCount - 1;
				if(value < 0) value = 0;
				if(value == TopRowIndex) return;
				requireCheckTopRowIndex = false;
				InternalSetTopRowIndex(CheckTopRowIndex(value)); 
			}
		}
		/// <summary>
		/// Builds a caption such as "[Name] = 'Bob'" for an Equals condition. Every other condition
		/// uses "~", giving "[Name] ~ 'Bob'". The value text comes from the column's filter display
		/// text.
		/// </summary>
		private string GetAutoFilterDisplayText(GridColumn column, object _value, AutoFilterCondition condition) {
			string filterValueText = GetFilterDisplayTextByColumn(column, _value);
			string conditionText = string.Format("{0} '{1}'", 
				condition == AutoFilterCondition.Equals ? "=" : "~",
				filterValueText);
			return string.Format("[{0}] {1}", column.Caption, conditionText);
		}
		protected override void OnResetSerializationProperties(OptionsLayoutBase options) {
			base.OnResetSerializationProperties(options);
			OptionsLayoutGrid opt = options as OptionsLayoutGrid;
			// When a grid layout options object is passed with StoreAllOptions off, only the base
			// reset runs. With any other options type, or with StoreAllOptions on, the option
			// groups listed below are also reset to their defaults.
			if(opt != null && !opt.StoreAllOptions) return;
			OptionsPrint.Reset();
			OptionsHint.Reset();
			OptionsDetail.Reset();
			OptionsCustomization.Reset();
			OptionsNavigation.Reset();
			OptionsPrint.Reset();
			OptionsMenu.Reset();
		}		
	}
}
