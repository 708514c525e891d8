/*
 * Builds a control of eleven bottom-aligned tabs, each holding a single-select detail list that
 * shares one DPI-sized icon list.
 */
namespace cwPropertiesCtl
{
    public partial class ctlGroup : global::System.Windows.Forms.UserControl
    {

        /// <summary>
        /// Needs objDPIHelper set beforehand; icons get string keys "0" to "31" in load order.
        /// </summary>
        [global::System.Diagnostics.DebuggerStepThrough()]
        private void InitializeComponent()
        {
            this.components = new global::System.ComponentModel.Container();
            var resources = new global::System.ComponentModel.ComponentResourceManager(typeof(ctlGroup));
            this.ImageList1 = new global::System.Windows.Forms.ImageList(this.components);
            this.tabControl = new global::System.Windows.Forms.TabControl();
            this.tbPlated = new global::System.Windows.Forms.TabPage();
            this.lvPlated = new global::System.Windows.Forms.ListView();
            this.ColumnHeader9 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader10 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader11 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader12 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader13 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader14 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader15 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader16 = new global::System.Windows.Forms.ColumnHeader();
            this.tbNonPlated = new global::System.Windows.Forms.TabPage();
            this.lvNonPlated = new global::System.Windows.Forms.ListView();
            this.ColumnHeader17 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader18 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader19 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader20 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader21 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader22 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader23 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader24 = new global::System.Windows.Forms.ColumnHeader();
            this.tbComponents = new global::System.Windows.Forms.TabPage();
            this.lvComponents = new global::System.Windows.Forms.ListView();
            this.ColumnHeader25 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader26 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader27 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader28 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader29 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader30 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader31 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader32 = new global::System.Windows.Forms.ColumnHeader();
            this.tbOutlines = new global::System.Windows.Forms.TabPage();
            this.lvOutlines = new global::System.Windows.Forms.ListView();
            this.ColumnHeader33 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader34 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader35 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader36 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader37 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader38 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader39 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader40 = new global::System.Windows.Forms.ColumnHeader();
            this.tbAnnotations = new global::System.Windows.Forms.TabPage();
            this.lvAnnotations = new global::System.Windows.Forms.ListView();
            this.ColumnHeader41 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader42 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader43 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader44 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader45 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader46 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader47 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader48 = new global::System.Windows.Forms.ColumnHeader();
            this.tbPads = new global::System.Windows.Forms.TabPage();
            this.lvPads = new global::System.Windows.Forms.ListView();
            this.ColumnHeader49 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader50 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader51 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader52 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader53 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader54 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader55 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader56 = new global::System.Windows.Forms.ColumnHeader();
            this.tbFilledAreas = new global::System.Windows.Forms.TabPage();
            this.lvFilledAreas = new global::System.Windows.Forms.ListView();
            this.ColumnHeader57 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader58 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader59 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader60 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader61 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader62 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader63 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader64 = new global::System.Windows.Forms.ColumnHeader();
            this.tbVias = new global::System.Windows.Forms.TabPage();
            this.lvVias = new global::System.Windows.Forms.ListView();
            this.ColumnHeader65 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader66 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader67 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader68 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader69 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader70 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader71 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader72 = new global::System.Windows.Forms.ColumnHeader();
            this.tbTraces = new global::System.Windows.Forms.TabPage();
            this.lvTraces = new global::System.Windows.Forms.ListView();
            this.ColumnHeader73 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader74 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader75 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader76 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader77 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader78 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader79 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader80 = new global::System.Windows.Forms.ColumnHeader();
            this.tbLayers = new global::System.Windows.Forms.TabPage();
            this.lvLayers = new global::System.Windows.Forms.ListView();
            this.ColumnHeader81 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader82 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader83 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader84 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader85 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader86 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader87 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader88 = new global::System.Windows.Forms.ColumnHeader();
            this.tbBoardOutlines = new global::System.Windows.Forms.TabPage();
            this.lvBoardOutlines = new global::System.Windows.Forms.ListView();
            this.ColumnHeader1 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader2 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader3 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader4 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader5 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader6 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader7 = new global::System.Windows.Forms.ColumnHeader();
            this.ColumnHeader8 = new global::System.Windows.Forms.ColumnHeader();
            this.tabControl.SuspendLayout();
            this.tbPlated.SuspendLayout();
            this.tbNonPlated.SuspendLayout();
            this.tbComponents.SuspendLayout();
            this.tbOutlines.SuspendLayout();
            this.tbAnnotations.SuspendLayout();
            this.tbPads.SuspendLayout();
            this.tbFilledAreas.SuspendLayout();
            this.tbVias.SuspendLayout();
            this.tbTraces.SuspendLayout();
            this.tbLayers.SuspendLayout();
            this.tbBoardOutlines.SuspendLayout();
            this.SuspendLayout();
            // 
            // ImageList1
            // 
            this.ImageList1.ImageStream = ((global::System.Windows.Forms.ImageListStreamer)(resources.GetObject("ImageList1.ImageStream")));
            this.ImageList1.TransparentColor = global::System.Drawing.Color.Transparent;
            this.ImageList1.ColorDepth = global::System.Windows.Forms.ColorDepth.Depth32Bit;
            this.ImageList1.ImageSize = new global::System.Drawing.Size(this.objDPIHelper.GetImageSize(), this.objDPIHelper.GetImageSize());
            this.ImageList1.Images.Clear();
            global::System.Windows.Forms.ImageList.ImageCollection images2 = this.ImageList1.Images;
            string key2 = "0";
            cwDPIHelper.clsCWDPIHelper objDPIHelper2 = this.objDPIHelper;
            global::System.Resources.ResourceManager resources3 = resources;
            global::System.Drawing.Image image2 = objDPIHelper2.GetImageResource(ref resources3, "I_CWNonPlatedHole", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images2.Add(key2, image2);
            global::System.Windows.Forms.ImageList.ImageCollection images3 = this.ImageList1.Images;
            string key3 = "1";
            cwDPIHelper.clsCWDPIHelper objDPIHelper3 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image3 = objDPIHelper3.GetImageResource(ref resources3, "i_cwplatedhole", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images3.Add(key3, image3);
            global::System.Windows.Forms.ImageList.ImageCollection images4 = this.ImageList1.Images;
            string key4 = "2";
            cwDPIHelper.clsCWDPIHelper objDPIHelper4 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image4 = objDPIHelper4.GetImageResource(ref resources3, "i_cworientation1", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images4.Add(key4, image4);
            global::System.Windows.Forms.ImageList.ImageCollection images5 = this.ImageList1.Images;
            string key5 = "3";
            cwDPIHelper.clsCWDPIHelper objDPIHelper5 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image5 = objDPIHelper5.GetImageResource(ref resources3, "i_cworientation2", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images5.Add(key5, image5);
            global::System.Windows.Forms.ImageList.ImageCollection images6 = this.ImageList1.Images;
            string key6 = "4";
            cwDPIHelper.clsCWDPIHelper objDPIHelper6 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image6 = objDPIHelper6.GetImageResource(ref resources3, "i_cworientation3", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images6.Add(key6, image6);
            global::System.Windows.Forms.ImageList.ImageCollection images7 = this.ImageList1.Images;
            string key7 = "5";
            cwDPIHelper.clsCWDPIHelper objDPIHelper7 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image7 = objDPIHelper7.GetImageResource(ref resources3, "i_cworientation4", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images7.Add(key7, image7);
            global::System.Windows.Forms.ImageList.ImageCollection images8 = this.ImageList1.Images;
            string key8 = "6";
            cwDPIHelper.clsCWDPIHelper objDPIHelper8 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image8 = objDPIHelper8.GetImageResource(ref resources3, "i_cworientation5", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images8.Add(key8, image8);
            global::System.Windows.Forms.ImageList.ImageCollection images9 = this.ImageList1.Images;
            string key9 = "7";
            cwDPIHelper.clsCWDPIHelper objDPIHelper9 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image9 = objDPIHelper9.GetImageResource(ref resources3, "i_cworientation6", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images9.Add(key9, image9);
            global::System.Windows.Forms.ImageList.ImageCollection images10 = this.ImageList1.Images;
            string key10 = "8";
            cwDPIHelper.clsCWDPIHelper objDPIHelper10 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image10 = objDPIHelper10.GetImageResource(ref resources3, "i_cwchipfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images10.Add(key10, image10);
            global::System.Windows.Forms.ImageList.ImageCollection images11 = this.ImageList1.Images;
            string key11 = "9";
            cwDPIHelper.clsCWDPIHelper objDPIHelper11 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image11 = objDPIHelper11.GetImageResource(ref resources3, "i_cwtext", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images11.Add(key11, image11);
            global::System.Windows.Forms.ImageList.ImageCollection images12 = this.ImageList1.Images;
            string key12 = "10";
            cwDPIHelper.clsCWDPIHelper objDPIHelper12 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image12 = objDPIHelper12.GetImageResource(ref resources3, "i_cwkeepout", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images12.Add(key12, image12);
            global::System.Windows.Forms.ImageList.ImageCollection images13 = this.ImageList1.Images;
            string key13 = "11";
            cwDPIHelper.clsCWDPIHelper objDPIHelper13 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image13 = objDPIHelper13.GetImageResource(ref resources3, "i_cwpad", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images13.Add(key13, image13);
            global::System.Windows.Forms.ImageList.ImageCollection images14 = this.ImageList1.Images;
            string key14 = "12";
            cwDPIHelper.clsCWDPIHelper objDPIHelper14 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image14 = objDPIHelper14.GetImageResource(ref resources3, "i_cwfilledarea", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images14.Add(key14, image14);
            global::System.Windows.Forms.ImageList.ImageCollection images15 = this.ImageList1.Images;
            string key15 = "13";
            cwDPIHelper.clsCWDPIHelper objDPIHelper15 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image15 = objDPIHelper15.GetImageResource(ref resources3, "i_cwcptinstance", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images15.Add(key15, image15);
            global::System.Windows.Forms.ImageList.ImageCollection images16 = this.ImageList1.Images;
            string key16 = "14";
            cwDPIHelper.clsCWDPIHelper objDPIHelper16 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image16 = objDPIHelper16.GetImageResource(ref resources3, "i_cwvias", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images16.Add(key16, image16);
            global::System.Windows.Forms.ImageList.ImageCollection images17 = this.ImageList1.Images;
            string key17 = "15";
            cwDPIHelper.clsCWDPIHelper objDPIHelper17 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image17 = objDPIHelper17.GetImageResource(ref resources3, "i_cwtrace", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images17.Add(key17, image17);
            global::System.Windows.Forms.ImageList.ImageCollection images18 = this.ImageList1.Images;
            string key18 = "16";
            cwDPIHelper.clsCWDPIHelper objDPIHelper18 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image18 = objDPIHelper18.GetImageResource(ref resources3, "i_cwlayer", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images18.Add(key18, image18);
            global::System.Windows.Forms.ImageList.ImageCollection images19 = this.ImageList1.Images;
            string key19 = "17";
            cwDPIHelper.clsCWDPIHelper objDPIHelper19 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image19 = objDPIHelper19.GetImageResource(ref resources3, "i_cwmechanicalcptinstance", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images19.Add(key19, image19);
            global::System.Windows.Forms.ImageList.ImageCollection images20 = this.ImageList1.Images;
            string key20 = "18";
            cwDPIHelper.clsCWDPIHelper objDPIHelper20 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image20 = objDPIHelper20.GetImageResource(ref resources3, "i_cwconductivelayer", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images20.Add(key20, image20);
            global::System.Windows.Forms.ImageList.ImageCollection images21 = this.ImageList1.Images;
            string key21 = "19";
            cwDPIHelper.clsCWDPIHelper objDPIHelper21 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image21 = objDPIHelper21.GetImageResource(ref resources3, "i_cwnonplatedholesfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images21.Add(key21, image21);
            global::System.Windows.Forms.ImageList.ImageCollection images22 = this.ImageList1.Images;
            string key22 = "20";
            cwDPIHelper.clsCWDPIHelper objDPIHelper22 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image22 = objDPIHelper22.GetImageResource(ref resources3, "i_cwplatedholefiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images22.Add(key22, image22);
            global::System.Windows.Forms.ImageList.ImageCollection images23 = this.ImageList1.Images;
            string key23 = "21";
            cwDPIHelper.clsCWDPIHelper objDPIHelper23 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image23 = objDPIHelper23.GetImageResource(ref resources3, "i_cwtextfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images23.Add(key23, image23);
            global::System.Windows.Forms.ImageList.ImageCollection images24 = this.ImageList1.Images;
            string key24 = "22";
            cwDPIHelper.clsCWDPIHelper objDPIHelper24 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image24 = objDPIHelper24.GetImageResource(ref resources3, "i_cwkeepoutfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images24.Add(key24, image24);
            global::System.Windows.Forms.ImageList.ImageCollection images25 = this.ImageList1.Images;
            string key25 = "23";
            cwDPIHelper.clsCWDPIHelper objDPIHelper25 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image25 = objDPIHelper25.GetImageResource(ref resources3, "i_cwpadsfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images25.Add(key25, image25);
            global::System.Windows.Forms.ImageList.ImageCollection images26 = this.ImageList1.Images;
            string key26 = "24";
            cwDPIHelper.clsCWDPIHelper objDPIHelper26 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image26 = objDPIHelper26.GetImageResource(ref resources3, "i_cwfilledareasfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images26.Add(key26, image26);
            global::System.Windows.Forms.ImageList.ImageCollection images27 = this.ImageList1.Images;
            string key27 = "25";
            cwDPIHelper.clsCWDPIHelper objDPIHelper27 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image27 = objDPIHelper27.GetImageResource(ref resources3, "i_cwcomponentnewfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images27.Add(key27, image27);
            global::System.Windows.Forms.ImageList.ImageCollection images28 = this.ImageList1.Images;
            string key28 = "26";
            cwDPIHelper.clsCWDPIHelper objDPIHelper28 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image28 = objDPIHelper28.GetImageResource(ref resources3, "i_cwviasfiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images28.Add(key28, image28);
            global::System.Windows.Forms.ImageList.ImageCollection images29 = this.ImageList1.Images;
            string key29 = "27";
            cwDPIHelper.clsCWDPIHelper objDPIHelper29 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image29 = objDPIHelper29.GetImageResource(ref resources3, "i_cwtracefiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images29.Add(key29, image29);
            global::System.Windows.Forms.ImageList.ImageCollection images30 = this.ImageList1.Images;
            string key30 = "28";
            cwDPIHelper.clsCWDPIHelper objDPIHelper30 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image30 = objDPIHelper30.GetImageResource(ref resources3, "i_cwmechanicalcptinstancefiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images30.Add(key30, image30);
            global::System.Windows.Forms.ImageList.ImageCollection images31 = this.ImageList1.Images;
            string key31 = "29";
            cwDPIHelper.clsCWDPIHelper objDPIHelper31 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image31 = objDPIHelper31.GetImageResource(ref resources3, "i_cwlayershidden", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images31.Add(key31, image31);
            global::System.Windows.Forms.ImageList.ImageCollection images32 = this.ImageList1.Images;
            string key32 = "30";
            cwDPIHelper.clsCWDPIHelper objDPIHelper32 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image32 = objDPIHelper32.GetImageResource(ref resources3, "i_cwoutline", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images32.Add(key32, image32);
            global::System.Windows.Forms.ImageList.ImageCollection images33 = this.ImageList1.Images;
            string key33 = "31";
            cwDPIHelper.clsCWDPIHelper objDPIHelper33 = this.objDPIHelper;
            resources3 = resources;
            global::System.Drawing.Image image33 = objDPIHelper33.GetImageResource(ref resources3, "i_cwoutlinefiltered", default(cwDPIHelper.enumImageType));
            resources = (global::System.ComponentModel.ComponentResourceManager)resources3;
            images33.Add(key33, image33);
            // 
            // tabControl
            // 
            this.tabControl.Alignment = global::System.Windows.Forms.TabAlignment.Bottom;
            this.tabControl.Controls.Add(this.tbPlated);
            this.tabControl.Controls.Add(this.tbNonPlated);
            this.tabControl.Controls.Add(this.tbComponents);
            this.tabControl.Controls.Add(this.tbOutlines);
            this.tabControl.Controls.Add(this.tbAnnotations);
            this.tabControl.Controls.Add(this.tbPads);
            this.tabControl.Controls.Add(this.tbFilledAreas);
            this.tabControl.Controls.Add(this.tbVias);
            this.tabControl.Controls.Add(this.tbTraces);
            this.tabControl.Controls.Add(this.tbLayers);
            this.tabControl.Controls.Add(this.tbBoardOutlines);
            this.tabControl.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.tabControl.Location = new global::System.Drawing.Point(0, 0);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new global::System.Drawing.Size(745, 304);
            this.tabControl.TabIndex = 2;
            // 
            // tbPlated
            // 
            this.tbPlated.Controls.Add(this.lvPlated);
            this.tbPlated.Location = new global::System.Drawing.Point(4, 4);
            this.tbPlated.Name = "tbPlated";
            this.tbPlated.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbPlated.Size = new global::System.Drawing.Size(737, 278);
            this.tbPlated.TabIndex = 1;
            this.tbPlated.Text = "Plated Holes";
            this.tbPlated.UseVisualStyleBackColor = true;
            // 
            // lvPlated
            // 
            this.lvPlated.AllowColumnReorder = true;
            this.lvPlated.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader9, this.ColumnHeader10, this.ColumnHeader11, this.ColumnHeader12, this.ColumnHeader13, this.ColumnHeader14, this.ColumnHeader15, this.ColumnHeader16 });
            this.lvPlated.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvPlated.FullRowSelect = true;
            this.lvPlated.HideSelection = false;
            this.lvPlated.Location = new global::System.Drawing.Point(3, 3);
            this.lvPlated.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvPlated.MultiSelect = false;
            this.lvPlated.Name = "lvPlated";
            this.lvPlated.Size = new global::System.Drawing.Size(731, 272);
            this.lvPlated.SmallImageList = this.ImageList1;
            this.lvPlated.TabIndex = 1;
            this.lvPlated.UseCompatibleStateImageBehavior = false;
            this.lvPlated.View = global::System.Windows.Forms.View.Details;
            // 
            // tbNonPlated
            // 
            this.tbNonPlated.Controls.Add(this.lvNonPlated);
            this.tbNonPlated.Location = new global::System.Drawing.Point(4, 4);
            this.tbNonPlated.Name = "tbNonPlated";
            this.tbNonPlated.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbNonPlated.Size = new global::System.Drawing.Size(737, 278);
            this.tbNonPlated.TabIndex = 2;
            this.tbNonPlated.Text = "Non-Plated Holes";
            this.tbNonPlated.UseVisualStyleBackColor = true;
            // 
            // lvNonPlated
            // 
            this.lvNonPlated.AllowColumnReorder = true;
            this.lvNonPlated.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader17, this.ColumnHeader18, this.ColumnHeader19, this.ColumnHeader20, this.ColumnHeader21, this.ColumnHeader22, this.ColumnHeader23, this.ColumnHeader24 });
            this.lvNonPlated.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvNonPlated.FullRowSelect = true;
            this.lvNonPlated.HideSelection = false;
            this.lvNonPlated.Location = new global::System.Drawing.Point(3, 3);
            this.lvNonPlated.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvNonPlated.MultiSelect = false;
            this.lvNonPlated.Name = "lvNonPlated";
            this.lvNonPlated.Size = new global::System.Drawing.Size(731, 272);
            this.lvNonPlated.SmallImageList = this.ImageList1;
            this.lvNonPlated.TabIndex = 1;
            this.lvNonPlated.UseCompatibleStateImageBehavior = false;
            this.lvNonPlated.View = global::System.Windows.Forms.View.Details;
            // 
            // tbComponents
            // 
            this.tbComponents.Controls.Add(this.lvComponents);
            this.tbComponents.Location = new global::System.Drawing.Point(4, 4);
            this.tbComponents.Name = "tbComponents";
            this.tbComponents.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbComponents.Size = new global::System.Drawing.Size(737, 278);
            this.tbComponents.TabIndex = 3;
            this.tbComponents.Text = "Components";
            this.tbComponents.UseVisualStyleBackColor = true;
            // 
            // lvComponents
            // 
            this.lvComponents.AllowColumnReorder = true;
            this.lvComponents.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader25, this.ColumnHeader26, this.ColumnHeader27, this.ColumnHeader28, this.ColumnHeader29, this.ColumnHeader30, this.ColumnHeader31, this.ColumnHeader32 });
            this.lvComponents.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvComponents.FullRowSelect = true;
            this.lvComponents.HideSelection = false;
            this.lvComponents.Location = new global::System.Drawing.Point(3, 3);
            this.lvComponents.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvComponents.MultiSelect = false;
            this.lvComponents.Name = "lvComponents";
            this.lvComponents.Size = new global::System.Drawing.Size(731, 272);
            this.lvComponents.SmallImageList = this.ImageList1;
            this.lvComponents.TabIndex = 1;
            this.lvComponents.UseCompatibleStateImageBehavior = false;
            this.lvComponents.View = global::System.Windows.Forms.View.Details;
            // 
            // tbOutlines
            // 
            this.tbOutlines.Controls.Add(this.lvOutlines);
            this.tbOutlines.Location = new global::System.Drawing.Point(4, 4);
            this.tbOutlines.Name = "tbOutlines";
            this.tbOutlines.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbOutlines.Size = new global::System.Drawing.Size(737, 278);
            this.tbOutlines.TabIndex = 4;
            this.tbOutlines.Text = "Outlines";
            this.tbOutlines.UseVisualStyleBackColor = true;
            // 
            // lvOutlines
            // 
            this.lvOutlines.AllowColumnReorder = true;
            this.lvOutlines.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader33, this.ColumnHeader34, this.ColumnHeader35, this.ColumnHeader36, this.ColumnHeader37, this.ColumnHeader38, this.ColumnHeader39, this.ColumnHeader40 });
            this.lvOutlines.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvOutlines.FullRowSelect = true;
            this.lvOutlines.HideSelection = false;
            this.lvOutlines.Location = new global::System.Drawing.Point(3, 3);
            this.lvOutlines.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvOutlines.MultiSelect = false;
            this.lvOutlines.Name = "lvOutlines";
            this.lvOutlines.Size = new global::System.Drawing.Size(731, 272);
            this.lvOutlines.SmallImageList = this.ImageList1;
            this.lvOutlines.TabIndex = 1;
            this.lvOutlines.UseCompatibleStateImageBehavior = false;
            this.lvOutlines.View = global::System.Windows.Forms.View.Details;
            // 
            // tbAnnotations
            // 
            this.tbAnnotations.Controls.Add(this.lvAnnotations);
            this.tbAnnotations.Location = new global::System.Drawing.Point(4, 4);
            this.tbAnnotations.Name = "tbAnnotations";
            this.tbAnnotations.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbAnnotations.Size = new global::System.Drawing.Size(737, 278);
            this.tbAnnotations.TabIndex = 5;
            this.tbAnnotations.Text = "Annotations";
            this.tbAnnotations.UseVisualStyleBackColor = true;
            // 
            // lvAnnotations
            // 
            this.lvAnnotations.AllowColumnReorder = true;
            this.lvAnnotations.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader41, this.ColumnHeader42, this.ColumnHeader43, this.ColumnHeader44, this.ColumnHeader45, this.ColumnHeader46, this.ColumnHeader47, this.ColumnHeader48 });
            this.lvAnnotations.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvAnnotations.FullRowSelect = true;
            this.lvAnnotations.HideSelection = false;
            this.lvAnnotations.Location = new global::System.Drawing.Point(3, 3);
            this.lvAnnotations.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvAnnotations.MultiSelect = false;
            this.lvAnnotations.Name = "lvAnnotations";
            this.lvAnnotations.Size = new global::System.Drawing.Size(731, 272);
            this.lvAnnotations.SmallImageList = this.ImageList1;
            this.lvAnnotations.TabIndex = 1;
            this.lvAnnotations.UseCompatibleStateImageBehavior = false;
            this.lvAnnotations.View = global::System.Windows.Forms.View.Details;
            // 
            // tbPads
            // 
            this.tbPads.Controls.Add(this.lvPads);
            this.tbPads.Location = new global::System.Drawing.Point(4, 4);
            this.tbPads.Name = "tbPads";
            this.tbPads.Size = new global::System.Drawing.Size(737, 278);
            this.tbPads.TabIndex = 6;
            this.tbPads.Text = "Pads";
            this.tbPads.UseVisualStyleBackColor = true;
            // 
            // lvPads
            // 
            this.lvPads.AllowColumnReorder = true;
            this.lvPads.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader49, this.ColumnHeader50, this.ColumnHeader51, this.ColumnHeader52, this.ColumnHeader53, this.ColumnHeader54, this.ColumnHeader55, this.ColumnHeader56 });
            this.lvPads.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvPads.FullRowSelect = true;
            this.lvPads.HideSelection = false;
            this.lvPads.Location = new global::System.Drawing.Point(0, 0);
            this.lvPads.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvPads.MultiSelect = false;
            this.lvPads.Name = "lvPads";
            this.lvPads.Size = new global::System.Drawing.Size(737, 278);
            this.lvPads.SmallImageList = this.ImageList1;
            this.lvPads.TabIndex = 1;
            this.lvPads.UseCompatibleStateImageBehavior = false;
            this.lvPads.View = global::System.Windows.Forms.View.Details;
            // 
            // tbFilledAreas
            // 
            this.tbFilledAreas.Controls.Add(this.lvFilledAreas);
            this.tbFilledAreas.Location = new global::System.Drawing.Point(4, 4);
            this.tbFilledAreas.Name = "tbFilledAreas";
            this.tbFilledAreas.Size = new global::System.Drawing.Size(737, 278);
            this.tbFilledAreas.TabIndex = 7;
            this.tbFilledAreas.Text = "Filled Areas";
            this.tbFilledAreas.UseVisualStyleBackColor = true;
            // 
            // lvFilledAreas
            // 
            this.lvFilledAreas.AllowColumnReorder = true;
            this.lvFilledAreas.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader57, this.ColumnHeader58, this.ColumnHeader59, this.ColumnHeader60, this.ColumnHeader61, this.ColumnHeader62, this.ColumnHeader63, this.ColumnHeader64 });
            this.lvFilledAreas.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvFilledAreas.FullRowSelect = true;
            this.lvFilledAreas.HideSelection = false;
            this.lvFilledAreas.Location = new global::System.Drawing.Point(0, 0);
            this.lvFilledAreas.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvFilledAreas.MultiSelect = false;
            this.lvFilledAreas.Name = "lvFilledAreas";
            this.lvFilledAreas.Size = new global::System.Drawing.Size(737, 278);
            this.lvFilledAreas.SmallImageList = this.ImageList1;
            this.lvFilledAreas.TabIndex = 1;
            this.lvFilledAreas.UseCompatibleStateImageBehavior = false;
            this.lvFilledAreas.View = global::System.Windows.Forms.View.Details;
            // 
            // tbVias
            // 
            this.tbVias.Controls.Add(this.lvVias);
            this.tbVias.Location = new global::System.Drawing.Point(4, 4);
            this.tbVias.Name = "tbVias";
            this.tbVias.Size = new global::System.Drawing.Size(737, 278);
            this.tbVias.TabIndex = 8;
            this.tbVias.Text = "Vias";
            this.tbVias.UseVisualStyleBackColor = true;
            // 
            // lvVias
            // 
            this.lvVias.AllowColumnReorder = true;
            this.lvVias.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader65, this.ColumnHeader66, this.ColumnHeader67, this.ColumnHeader68, this.ColumnHeader69, this.ColumnHeader70, this.ColumnHeader71, this.ColumnHeader72 });
            this.lvVias.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvVias.FullRowSelect = true;
            this.lvVias.HideSelection = false;
            this.lvVias.Location = new global::System.Drawing.Point(0, 0);
            this.lvVias.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvVias.MultiSelect = false;
            this.lvVias.Name = "lvVias";
            this.lvVias.Size = new global::System.Drawing.Size(737, 278);
            this.lvVias.SmallImageList = this.ImageList1;
            this.lvVias.TabIndex = 1;
            this.lvVias.UseCompatibleStateImageBehavior = false;
            this.lvVias.View = global::System.Windows.Forms.View.Details;
            // 
            // tbTraces
            // 
            this.tbTraces.Controls.Add(this.lvTraces);
            this.tbTraces.Location = new global::System.Drawing.Point(4, 4);
            this.tbTraces.Name = "tbTraces";
            this.tbTraces.Size = new global::System.Drawing.Size(737, 278);
            this.tbTraces.TabIndex = 9;
            this.tbTraces.Text = "Traces";
            this.tbTraces.UseVisualStyleBackColor = true;
            // 
            // lvTraces
            // 
            this.lvTraces.AllowColumnReorder = true;
            this.lvTraces.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader73, this.ColumnHeader74, this.ColumnHeader75, this.ColumnHeader76, this.ColumnHeader77, this.ColumnHeader78, this.ColumnHeader79, this.ColumnHeader80 });
            this.lvTraces.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvTraces.FullRowSelect = true;
            this.lvTraces.HideSelection = false;
            this.lvTraces.Location = new global::System.Drawing.Point(0, 0);
            this.lvTraces.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvTraces.MultiSelect = false;
            this.lvTraces.Name = "lvTraces";
            this.lvTraces.Size = new global::System.Drawing.Size(737, 278);
            this.lvTraces.SmallImageList = this.ImageList1;
            this.lvTraces.TabIndex = 1;
            this.lvTraces.UseCompatibleStateImageBehavior = false;
            this.lvTraces.View = global::System.Windows.Forms.View.Details;
            // 
            // tbLayers
            // 
            this.tbLayers.Controls.Add(this.lvLayers);
            this.tbLayers.Location = new global::System.Drawing.Point(4, 4);
            this.tbLayers.Name = "tbLayers";
            this.tbLayers.Size = new global::System.Drawing.Size(737, 278);
            this.tbLayers.TabIndex = 10;
            this.tbLayers.Text = "Layers";
            this.tbLayers.UseVisualStyleBackColor = true;
            // 
            // lvLayers
            // 
            this.lvLayers.AllowColumnReorder = true;
            this.lvLayers.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader81, this.ColumnHeader82, this.ColumnHeader83, this.ColumnHeader84, this.ColumnHeader85, this.ColumnHeader86, this.ColumnHeader87, this.ColumnHeader88 });
            this.lvLayers.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvLayers.FullRowSelect = true;
            this.lvLayers.HideSelection = false;
            this.lvLayers.Location = new global::System.Drawing.Point(0, 0);
            this.lvLayers.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvLayers.MultiSelect = false;
            this.lvLayers.Name = "lvLayers";
            this.lvLayers.Size = new global::System.Drawing.Size(737, 278);
            this.lvLayers.SmallImageList = this.ImageList1;
            this.lvLayers.TabIndex = 1;
            this.lvLayers.UseCompatibleStateImageBehavior = false;
            this.lvLayers.View = global::System.Windows.Forms.View.Details;
            // 
            // tbBoardOutlines
            // 
            this.tbBoardOutlines.Controls.Add(this.lvBoardOutlines);
            this.tbBoardOutlines.Location = new global::System.Drawing.Point(4, 4);
            this.tbBoardOutlines.Name = "tbBoardOutlines";
            this.tbBoardOutlines.Padding = new global::System.Windows.Forms.Padding(3);
            this.tbBoardOutlines.Size = new global::System.Drawing.Size(737, 278);
            this.tbBoardOutlines.TabIndex = 11;
            this.tbBoardOutlines.Text = "Board Outlines";
            this.tbBoardOutlines.UseVisualStyleBackColor = true;
            // 
            // lvBoardOutlines
            // 
            this.lvBoardOutlines.AllowColumnReorder = true;
            this.lvBoardOutlines.Columns.AddRange(new global::System.Windows.Forms.ColumnHeader[] { this.ColumnHeader1, this.ColumnHeader2, this.ColumnHeader3, this.ColumnHeader4, this.ColumnHeader5, this.ColumnHeader6, this.ColumnHeader7, this.ColumnHeader8 });
            this.lvBoardOutlines.Dock = global::System.Windows.Forms.DockStyle.Fill;
            this.lvBoardOutlines.FullRowSelect = true;
            this.lvBoardOutlines.HideSelection = false;
            this.lvBoardOutlines.Location = new global::System.Drawing.Point(3, 3);
            this.lvBoardOutlines.Margin = new global::System.Windows.Forms.Padding(4);
            this.lvBoardOutlines.MultiSelect = false;
            this.lvBoardOutlines.Name = "lvBoardOutlines";
            this.lvBoardOutlines.Size = new global::System.Drawing.Size(731, 272);
            this.lvBoardOutlines.SmallImageList = this.ImageList1;
            this.lvBoardOutlines.TabIndex = 2;
            this.lvBoardOutlines.UseCompatibleStateImageBehavior = false;
            this.lvBoardOutlines.View = global::System.Windows.Forms.View.Details;
            // 
            // ctlGroup
            // 
            this.Controls.Add(this.tabControl);
            this.Margin = new global::System.Windows.Forms.Padding(4);
            this.Name = "ctlGroup";
            this.Size = new global::System.Drawing.Size(745, 304);
            this.tabControl.ResumeLayout(false);
            this.tbPlated.ResumeLayout(false);
            this.tbNonPlated.ResumeLayout(false);
            this.tbComponents.ResumeLayout(false);
            this.tbOutlines.ResumeLayout(false);
            this.tbAnnotations.ResumeLayout(false);
            this.tbPads.ResumeLayout(false);
            this.tbFilledAreas.ResumeLayout(false);
            this.tbVias.ResumeLayout(false);
            this.tbTraces.ResumeLayout(false);
            this.tbLayers.ResumeLayout(false);
            this.tbBoardOutlines.ResumeLayout(false);
            this.ResumeLayout(false);
        }
    }
}
