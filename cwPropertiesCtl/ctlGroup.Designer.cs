namespace cwPropertiesCtl
{
    public partial class ctlGroup
    {
        /// <summary>Picks the list images in the size for the screen's DPI.</summary>
        private cwDPIHelper.clsCWDPIHelper objDPIHelper = cwDPIHelper.clsCWDPIHelper.Instance();
        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.ImageList ImageList1;
        private System.Windows.Forms.TabControl tabControl;
        private System.Windows.Forms.TabPage tbPlated;
        private System.Windows.Forms.ListView lvPlated;
        private System.Windows.Forms.ColumnHeader ColumnHeader9;
        private System.Windows.Forms.ColumnHeader ColumnHeader10;
        private System.Windows.Forms.ColumnHeader ColumnHeader11;
        private System.Windows.Forms.ColumnHeader ColumnHeader12;
        private System.Windows.Forms.ColumnHeader ColumnHeader13;
        private System.Windows.Forms.ColumnHeader ColumnHeader14;
        private System.Windows.Forms.ColumnHeader ColumnHeader15;
        private System.Windows.Forms.ColumnHeader ColumnHeader16;
        private System.Windows.Forms.TabPage tbNonPlated;
        private System.Windows.Forms.ListView lvNonPlated;
        private System.Windows.Forms.ColumnHeader ColumnHeader17;
        private System.Windows.Forms.ColumnHeader ColumnHeader18;
        private System.Windows.Forms.ColumnHeader ColumnHeader19;
        private System.Windows.Forms.ColumnHeader ColumnHeader20;
        private System.Windows.Forms.ColumnHeader ColumnHeader21;
        private System.Windows.Forms.ColumnHeader ColumnHeader22;
        private System.Windows.Forms.ColumnHeader ColumnHeader23;
        private System.Windows.Forms.ColumnHeader ColumnHeader24;
        private System.Windows.Forms.TabPage tbComponents;
        private System.Windows.Forms.ListView lvComponents;
        private System.Windows.Forms.ColumnHeader ColumnHeader25;
        private System.Windows.Forms.ColumnHeader ColumnHeader26;
        private System.Windows.Forms.ColumnHeader ColumnHeader27;
        private System.Windows.Forms.ColumnHeader ColumnHeader28;
        private System.Windows.Forms.ColumnHeader ColumnHeader29;
        private System.Windows.Forms.ColumnHeader ColumnHeader30;
        private System.Windows.Forms.ColumnHeader ColumnHeader31;
        private System.Windows.Forms.ColumnHeader ColumnHeader32;
        private System.Windows.Forms.TabPage tbOutlines;
        private System.Windows.Forms.ListView lvOutlines;
        private System.Windows.Forms.ColumnHeader ColumnHeader33;
        private System.Windows.Forms.ColumnHeader ColumnHeader34;
        private System.Windows.Forms.ColumnHeader ColumnHeader35;
        private System.Windows.Forms.ColumnHeader ColumnHeader36;
        private System.Windows.Forms.ColumnHeader ColumnHeader37;
        private System.Windows.Forms.ColumnHeader ColumnHeader38;
        private System.Windows.Forms.ColumnHeader ColumnHeader39;
        private System.Windows.Forms.ColumnHeader ColumnHeader40;
        private System.Windows.Forms.TabPage tbAnnotations;
        private System.Windows.Forms.ListView lvAnnotations;
        private System.Windows.Forms.ColumnHeader ColumnHeader41;
        private System.Windows.Forms.ColumnHeader ColumnHeader42;
        private System.Windows.Forms.ColumnHeader ColumnHeader43;
        private System.Windows.Forms.ColumnHeader ColumnHeader44;
        private System.Windows.Forms.ColumnHeader ColumnHeader45;
        private System.Windows.Forms.ColumnHeader ColumnHeader46;
        private System.Windows.Forms.ColumnHeader ColumnHeader47;
        private System.Windows.Forms.ColumnHeader ColumnHeader48;
        private System.Windows.Forms.TabPage tbPads;
        private System.Windows.Forms.ListView lvPads;
        private System.Windows.Forms.ColumnHeader ColumnHeader49;
        private System.Windows.Forms.ColumnHeader ColumnHeader50;
        private System.Windows.Forms.ColumnHeader ColumnHeader51;
        private System.Windows.Forms.ColumnHeader ColumnHeader52;
        private System.Windows.Forms.ColumnHeader ColumnHeader53;
        private System.Windows.Forms.ColumnHeader ColumnHeader54;
        private System.Windows.Forms.ColumnHeader ColumnHeader55;
        private System.Windows.Forms.ColumnHeader ColumnHeader56;
        private System.Windows.Forms.TabPage tbFilledAreas;
        private System.Windows.Forms.ListView lvFilledAreas;
        private System.Windows.Forms.ColumnHeader ColumnHeader57;
        private System.Windows.Forms.ColumnHeader ColumnHeader58;
        private System.Windows.Forms.ColumnHeader ColumnHeader59;
        private System.Windows.Forms.ColumnHeader ColumnHeader60;
        private System.Windows.Forms.ColumnHeader ColumnHeader61;
        private System.Windows.Forms.ColumnHeader ColumnHeader62;
        private System.Windows.Forms.ColumnHeader ColumnHeader63;
        private System.Windows.Forms.ColumnHeader ColumnHeader64;
        private System.Windows.Forms.TabPage tbVias;
        private System.Windows.Forms.ListView lvVias;
        private System.Windows.Forms.ColumnHeader ColumnHeader65;
        private System.Windows.Forms.ColumnHeader ColumnHeader66;
        private System.Windows.Forms.ColumnHeader ColumnHeader67;
        private System.Windows.Forms.ColumnHeader ColumnHeader68;
        private System.Windows.Forms.ColumnHeader ColumnHeader69;
        private System.Windows.Forms.ColumnHeader ColumnHeader70;
        private System.Windows.Forms.ColumnHeader ColumnHeader71;
        private System.Windows.Forms.ColumnHeader ColumnHeader72;
        private System.Windows.Forms.TabPage tbTraces;
        private System.Windows.Forms.ListView lvTraces;
        private System.Windows.Forms.ColumnHeader ColumnHeader73;
        private System.Windows.Forms.ColumnHeader ColumnHeader74;
        private System.Windows.Forms.ColumnHeader ColumnHeader75;
        private System.Windows.Forms.ColumnHeader ColumnHeader76;
        private System.Windows.Forms.ColumnHeader ColumnHeader77;
        private System.Windows.Forms.ColumnHeader ColumnHeader78;
        private System.Windows.Forms.ColumnHeader ColumnHeader79;
        private System.Windows.Forms.ColumnHeader ColumnHeader80;
        private System.Windows.Forms.TabPage tbLayers;
        private System.Windows.Forms.ListView lvLayers;
        private System.Windows.Forms.ColumnHeader ColumnHeader81;
        private System.Windows.Forms.ColumnHeader ColumnHeader82;
        private System.Windows.Forms.ColumnHeader ColumnHeader83;
        private System.Windows.Forms.ColumnHeader ColumnHeader84;
        private System.Windows.Forms.ColumnHeader ColumnHeader85;
        private System.Windows.Forms.ColumnHeader ColumnHeader86;
        private System.Windows.Forms.ColumnHeader ColumnHeader87;
        private System.Windows.Forms.ColumnHeader ColumnHeader88;
        private System.Windows.Forms.TabPage tbBoardOutlines;
        private System.Windows.Forms.ListView lvBoardOutlines;
        private System.Windows.Forms.ColumnHeader ColumnHeader1;
        private System.Windows.Forms.ColumnHeader ColumnHeader2;
        private System.Windows.Forms.ColumnHeader ColumnHeader3;
        private System.Windows.Forms.ColumnHeader ColumnHeader4;
        private System.Windows.Forms.ColumnHeader ColumnHeader5;
        private System.Windows.Forms.ColumnHeader ColumnHeader6;
        private System.Windows.Forms.ColumnHeader ColumnHeader7;
        private System.Windows.Forms.ColumnHeader ColumnHeader8;

        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
                components.Dispose();
            // Tabs without items are taken off the tab control, so they are not disposed with it.
            if (disposing && arrPages != null)
            {
                foreach (global::System.Windows.Forms.TabPage page in arrPages)
                {
                    if (page.Parent == null)
                        page.Dispose();
                }
            }
            base.Dispose(disposing);
        }
    }
}
