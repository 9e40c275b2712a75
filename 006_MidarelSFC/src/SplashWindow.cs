using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using VALRIVIA.Framework.Globalization.Localizer;
using VALRIVIA.Framework.UI.Forms.Control;
using VALRIVIA.Framework.Util;
using Midarel.SFC.Extensions;
using Midarel.SFC.Utilities;

namespace Midarel.SFC
{
    /// <summary>
    /// Closing and click handling come from the framework SplashForm base.
    /// </summary>
    public class SplashWindow :
        VALRIVIA.Framework.UI.Forms.Control.SplashForm
    {
        #region フィールド
        /// <summary>
        /// カルチャ
        /// </summary>
        private CultureEntity _cultureEntity;
        #endregion

        #region コンストラクタ
        public SplashWindow()
        {
            // この呼び出しは、Windows フォーム デザイナで必要です。
            this.InitializeComponent();

            // この下に初期化処理を追加します。
            Controls.OfType<Control>().Iterate(x =>
            {
                // Labels and panels cover most of the form, so without this forwarding, clicks on
                // them would not reach the splash's OnClick.
                x.Click += (s, e) => this.OnClick(e);
            });

            Action<Control> setDoubleBuffering = control =>
            {
                // DoubleBuffered is not public on Panel, so it is set through reflection. This
                // reduces flicker when the panels' background images repaint.
                control.GetType().InvokeMember("DoubleBuffered",
                    System.Reflection.BindingFlags.SetProperty | System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.NonPublic,
                    null, control, new object[] { true });
            };
            setDoubleBuffering(this.IconPanel);
            setDoubleBuffering(this.LogoPanel);
        }
        #endregion
        #region メソッド
        protected override void OnCreateControl()
        {
            base.OnCreateControl();

            // The logo image is assigned once the handle exists rather than in the constructor.
            this.LogoPanel.BackgroundImage =
                VALRIVIA.Framework.Util.Country.IsNorthAmerica ? Properties.Resources.Transparent_SplashLogo : VALRIVIA.Framework.Util.Country.IsCarrier ? Properties.Resources.Transparent_SplashLogo :  Properties.Resources.Transparent_SplashLogo;
            this.CopyrightLabel.Text = this.Copyright;
            this.VersionLabel.Text = "Version " + this.Version;
        }

        /// <summary>
        /// 描画
        /// </summary>
        /// <param name="e"></param>
        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
        }

        /// <summary>
        /// リソースのロード
        /// </summary>
        protected override void LoadResource()
        {
            // The entity is cached, so only the first call touches the file system. Later calls
            // reapply the cached resources.
            if(_cultureEntity == null)
            {
                // "culture.xml" をローカルから探す
                string cultureXml = AppUtility.GetLocalizedPath("culture");
                if(string.IsNullOrEmpty(cultureXml))
                {
                    // Fallback when no localized file is found: <application
                    // path>\config\culture.xml.
                    cultureXml = System.IO.Path.Combine( VALRIVIA.Framework.Util.AppUtils.GetAppPath() , "config" , "culture.xml" );
                }
                if(System.IO.File.Exists(cultureXml))
                {
                    GenericXmlSerializer<CultureEntity> serializer =
                       new GenericXmlSerializer<CultureEntity>();
                    _cultureEntity = serializer.ReadObject(cultureXml);
                }
            }
            // With no culture file anywhere, the designer's default texts stay in place.
            if(_cultureEntity == null)
            {
                return;
            }

            if(_cultureEntity.ControlResource != null)
            {
                this.ControlManager.Resource = _cultureEntity.ControlResource;
                // Control and status-bar resources are assigned and then applied. The message
                // resource is only assigned, because messages are looked up on demand.
                this.ControlManager.Load();
            }
            if(_cultureEntity.StatusBarResource != null)
            {
                this.StatusStripManager.Resource = _cultureEntity.StatusBarResource;
                this.StatusStripManager.Load();
            }
            if(_cultureEntity.MessageResource != null)
            {
                this.MessageManager.Resource = _cultureEntity.MessageResource;
            }
        }

        public void SetClickableRange()
        {
            // Clickable area in form coordinates, covering (5,5) to (25,25).
            this.ClickableRange = new Rectangle( 5 , 5 , 20 , 20 );
            LogoPanel.Click += ( s , e ) =>
            {
                MouseEventArgs args = e as MouseEventArgs;
                if(args != null)
                {
                    // Panel-relative click points are shifted into form coordinates. With
                    // LogoPanel at (15,15), a click at (3,4) in the panel becomes (18,19), which
                    // falls inside the clickable range.
                    this.OnClick( new MouseEventArgs( args.Button , args.Clicks , args.Location.X + LogoPanel.Left , args.Location.Y + LogoPanel.Top , args.Delta ) );
                }
            };
        }

        /// <summary>
        /// スプラッシュを閉じる
        /// </summary>
        public void CloseSplash()
        {
            // Any exception from the base close is traced and swallowed, so callers never see it.
            try { base.CloseSplash(); }
            catch(Exception ex)
            {
                Common.Trace.Write( ex , true );
            }
        }
        #endregion

        #region 後処理
        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing"></param>
        protected override void Dispose( bool disposing )
        {
            if(disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose( disposing );
        }
        #endregion

        #region Windows フォーム デザイナで生成されたコード 
        private System.ComponentModel.IContainer components;

        internal BasicLabel CopyrightLabel;
        internal BasicLabel VersionLabel;
        internal BasicLabel ProductNameLabel;
        internal BasicLabel ProductSubNameLabel;
        /// <summary>
        /// Private panels double-buffered by the constructor.
        /// </summary>
        private System.Windows.Forms.Panel LogoPanel;
        private System.Windows.Forms.Panel IconPanel;
        // NOTE: 以下のプロシージャは Windows フォーム デザイナで必要です。
        // Windows フォーム デザイナを使って変更できます。
        // コード エディタを使って変更しないでください。
        private void InitializeComponent()
        {
            var customFormatter1 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            var customFormatter2 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            var customFormatter3 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            var customFormatter4 = new VALRIVIA.Framework.Globalization.Formatter.CustomFormatter();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(SplashWindow));
            this.CopyrightLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.VersionLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.ProductNameLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.ProductSubNameLabel = new VALRIVIA.Framework.UI.Forms.Control.BasicLabel();
            this.LogoPanel = new System.Windows.Forms.Panel();
            this.IconPanel = new System.Windows.Forms.Panel();
            this.SuspendLayout();
            // 
            // CopyrightLabel
            // 
            this.CopyrightLabel.BackColor = System.Drawing.Color.Transparent;
            customFormatter1.FormatPattern = "";
            this.CopyrightLabel.CustomFormatter = customFormatter1;
            this.CopyrightLabel.Font = new System.Drawing.Font("Segoe UI", 10F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel);
            this.CopyrightLabel.Location = new System.Drawing.Point(6, 255);
            this.CopyrightLabel.Name = "CopyrightLabel";
            this.CopyrightLabel.Size = new System.Drawing.Size(428, 30);
            this.CopyrightLabel.TabIndex = 1;
            this.CopyrightLabel.Text = "(C)20XX Northwind Traders All Rights Reserved.";
            this.CopyrightLabel.TextAlign = System.Drawing.ContentAlignment.BottomRight;
            this.CopyrightLabel.Value = "(C)20XX Northwind Traders All Rights Reserved.";
            // 
            // VersionLabel
            // 
            this.VersionLabel.BackColor = System.Drawing.Color.Transparent;
            customFormatter2.FormatPattern = "";
            this.VersionLabel.CustomFormatter = customFormatter2;
            this.VersionLabel.Font = new System.Drawing.Font("Segoe UI", 13F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel);
            this.VersionLabel.Location = new System.Drawing.Point(80, 227);
            this.VersionLabel.Name = "VersionLabel";
            this.VersionLabel.Size = new System.Drawing.Size(280, 17);
            this.VersionLabel.TabIndex = 0;
            this.VersionLabel.Text = "Version X.X.X";
            this.VersionLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.VersionLabel.Value = "Version X.X.X";
            // 
            // ProductNameLabel
            // 
            this.ProductNameLabel.BackColor = System.Drawing.Color.Transparent;
            customFormatter3.FormatPattern = "";
            this.ProductNameLabel.CustomFormatter = customFormatter3;
            this.ProductNameLabel.Font = new System.Drawing.Font("Segoe UI", 19F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel);
            this.ProductNameLabel.Location = new System.Drawing.Point(6, 194);
            this.ProductNameLabel.Name = "ProductNameLabel";
            this.ProductNameLabel.Size = new System.Drawing.Size(428, 26);
            this.ProductNameLabel.TabIndex = 2;
            this.ProductNameLabel.Text = "Setting File Creation Software";
            this.ProductNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleCenter;
            this.ProductNameLabel.Value = "Setting File Creation Software";
            // 
            // ProductSubNameLabel
            // 
            this.ProductSubNameLabel.BackColor = System.Drawing.Color.Transparent;
            customFormatter4.FormatPattern = "";
            this.ProductSubNameLabel.CustomFormatter = customFormatter4;
            this.ProductSubNameLabel.Font = new System.Drawing.Font("Segoe UI", 13F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Pixel);
            this.ProductSubNameLabel.Location = new System.Drawing.Point(170, 228);
            this.ProductSubNameLabel.Name = "ProductSubNameLabel";
            this.ProductSubNameLabel.Size = new System.Drawing.Size(258, 22);
            this.ProductSubNameLabel.TabIndex = 3;
            this.ProductSubNameLabel.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            this.ProductSubNameLabel.Value = "";
            // 
            // LogoPanel
            // 
            this.LogoPanel.BackColor = System.Drawing.Color.Transparent;
            this.LogoPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None;
            this.LogoPanel.Location = new System.Drawing.Point(15, 15);
            this.LogoPanel.Name = "LogoPanel";
            this.LogoPanel.Size = new System.Drawing.Size(100, 50);
            this.LogoPanel.TabIndex = 4;
            // 
            // IconPanel
            // 
            this.IconPanel.BackColor = System.Drawing.Color.Transparent;
            this.IconPanel.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("IconPanel.BackgroundImage")));
            this.IconPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center;
            this.IconPanel.Location = new System.Drawing.Point(164, 75);
            this.IconPanel.Name = "IconPanel";
            this.IconPanel.Size = new System.Drawing.Size(113, 113);
            this.IconPanel.TabIndex = 5;
            // 
            // SplashWindow
            // 
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None;
            this.BackColor = System.Drawing.SystemColors.Control;
            this.BackgroundImage = ((System.Drawing.Image)(resources.GetObject("$this.BackgroundImage")));
            this.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch;
            this.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.ClientSize = new System.Drawing.Size(440, 290);
            this.Controls.Add(this.VersionLabel);
            this.Controls.Add(this.LogoPanel);
            this.Controls.Add(this.CopyrightLabel);
            this.Controls.Add(this.ProductNameLabel);
            this.Controls.Add(this.ProductSubNameLabel);
            this.Controls.Add(this.IconPanel);
            this.DoubleBuffered = true;
            this.ForeColor = System.Drawing.Color.White;
            this.Name = "SplashWindow";
            this.ResumeLayout(false);

        }
        #endregion
    }
}
