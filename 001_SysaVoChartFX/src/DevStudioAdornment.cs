/*
 * Paints a branded background in place of a chart's normal back adornment. It takes over the chart
 * area's back-adornment slot and moves the chart's other child controls into a private container
 * so they leave the chart's layout. Each paint fills the bound and picks logo and caption images
 * by width, shrinking or dropping them by height. It then draws a radial glow and, when there is
 * room, a cached snapshot of the chart itself below the caption. Attach must run before Detach,
 * which returns the saved adornment and the controls; the upgrade link and product name are read
 * from the license manager's extra data, with fallbacks.
 */
using System;
using System.Collections;
using System.Drawing;
using System.Drawing.Text;
using System.Drawing.Imaging;
using System.Drawing.Drawing2D;
using System.Threading;
using System.Windows.Forms;
using System.Windows.Forms.Design;
using System.Diagnostics;
using System.Security;
using SysaVo.ChartFX.UI;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	sealed class DevStudioAdornment : IAdornment, IDisposable, IUIObject
	{
		public DevStudioAdornment(ChartCore chart)
		{
			m_chart = chart;
		}

		/// <summary>
		/// m_adornment keeps the back adornment that Attach replaced; the paint swaps it back in
		/// for the length of the snapshot export.
		/// </summary>
		IAdornmentHost m_host;
		IAdornment m_adornment;
		ChartCore m_chart;
		/// <summary>
		/// Snapshot of the chart, built on the first paint that has room for it and reused
		/// afterwards; Detach disposes it.
		/// </summary>
		Image m_dynamicImage;

		/// <summary>
		/// Static, so one lock is shared by every instance while the logo and caption images are
		/// loaded and drawn.
		/// </summary>
		static Mutex m_mutex;

		static DevStudioAdornment()
		{
			m_mutex = new Mutex();
		}

		internal void Attach()
		{
			// The old adornment is read before this one is stored, so the saved value is the
			// chart's own adornment and not this object.
			ContainerFrame chart = m_chart.Area;
			m_adornment = chart.backAdornment;
			chart.backAdornment = this;
			InstallLayer(chart);
		}
		internal void Detach()
		{
			if (m_dynamicImage != null) m_dynamicImage.Dispose();
			RemoveLayer();
			m_chart.Invoke(m_adornment, false);
		}

		ContainerControl m_container;

		/// <summary>
		/// Children that come before the first ChartPanel move to dst, and that panel stays alone
		/// in src; for example, src [Toolbar, Legend, Panel] becomes src [Panel] with Toolbar and
		/// Legend added to dst.
		/// </summary>
		internal void MoveControls(Control src, Control dst)
		{
			Control.ControlCollection srcCollection = src.Controls;
			Control.ControlCollection dstCollection = dst.Controls;
			ChartPanel buffer = null;
			ArrayList nonports = new ArrayList();
			foreach (Control child in srcCollection)
			{
				if (buffer == null) buffer = child as ChartPanel;
				if (buffer == null) nonports.Add(child);
			}
			srcCollection.Clear();

			srcCollection.Add(buffer);
			foreach (Control child in nonports)
				dstCollection.Add(child);
		}
		/// <summary>
		/// The two calls below switch barCollection between the private container and the chart's
		/// own container, so the snapshot export lays out against the moved controls.
		/// </summary>
		internal void UseLayerControls(ContainerFrame chart)
		{
			chart.barCollection = m_container.Controls;
		}
		internal void UseChartControls(ContainerFrame chart)
		{
			chart.barCollection = chart.container.Controls;
		}
		internal static void OpenUrl(string url)
		{
			Process.Start(url);
		}
		internal static void ShowUpgradeDialog(ChartCore chart)
		{
			DevStudioPromptForm form = new DevStudioPromptForm(chart);
			DialogResult result = form.ShowDialog();
			// A cancelled dialog leaves the license state untouched; any other result clears
			// invalid marks, enables throttling, reapplies the license and repaints.
			if (result == DialogResult.Cancel)
				return;
			if (form.moreInfoSelected)
			{
				string url = string.Format("http://{0}", GetUpgradeUrl(chart));
				// Where starting a process raises SecurityException, the URL is shown in a
				// localized message instead.
				try
				{
					OpenUrl(url);
				}
				catch (SecurityException)
				{
					string message = string.Format(chart.GetLocalizedString("DevStudioLink"), url);
					MessageBox.Show(message);
				}
			}
			chart.m_licenseMgr.ClearInvalid();
			ChartLicense.ThrottleEnabled = true;
			chart.ApplyLicense();
			chart.Invalidate();
		}
		internal void InstallLayer(ContainerFrame chart)
		{
			m_container = new ContainerControl();
			MoveControls(chart.container, m_container);
			// The chart's control list now points at the private container, and the group layout
			// is recalculated so the moved controls stop taking space.
			chart.controls = m_container.Controls;
			chart.RecalcLayout(null, LayoutFlag.Group);
		}
		internal void RemoveLayer()
		{
			ContainerFrame chart = m_chart.Area;
			MoveControls(m_container, chart.container);
			m_container.Dispose();
			// barCollection is whatever the last UseLayerControls or UseChartControls call set;
			// after a paint that built a snapshot, it is the chart container's controls.
			chart.controls = chart.barCollection;
			chart.RecalcLayout(null, LayoutFlag.Group);
		}

		#region IAdornment Members

		void IAdornment.RecalcLayout(AdornmentItem item, ref Rectangle bound, ref Rectangle clip, int space)
		{
		}
		void IAdornment.GetInternalOffset(IAdornment adorn, InternalBorder border, out int xOffset, out int yOffset)
		{
			xOffset = 0;
			yOffset = 0;
		}
		AdornmentFlags IAdornment.Flags
		{
			get
			{
				return 0;
			}
		}
		IAdornmentHost IAdornment.Host
		{
			get
			{
				return m_host;
			}
			set
			{
				m_host = value;
			}
		}
		Color IAdornment.Color
		{
			get
			{
				return Color.Empty;
			}
			set
			{
			}
		}
		void IAdornment.Draw(Graphics g, Rectangle rect, Color color)
		{
		}

		Image GetImageResource(string name)
		{
			// A null name yields null, which is how a dropped logo or caption image is skipped
			// later; other names load the matching ".png" resource.
			if (name == null) return null;
			return  (Image)DrawingUtils.GetResourceString(name + ".png", true);
		}

		AdornmentFlags IAdornment.Draw(AdornmentItem item, IGraphicsEx gfxs, ref Rectangle bound, ref AdornmentInfo adornInfo, ref PaintInfo paintInfo)
		{
			Point offset = new Point(0, 0);
			Color clrBack = adornInfo.clrBack;
			bool foreColorDetermined = true;
			Rectangle rcClientClip = bound;
			Rectangle rc = bound;
			SolidBrush brush = new SolidBrush(clrBack);
			gfxs.CurrentObject = this;
			gfxs.FillRectangle(brush, bound);
			gfxs.CurrentObject = null;

			brush.Dispose();
			// In editing mode the control rectangle replaces the bound. In NoDebugSeek mode only
			// the fill and glow are drawn, shifted by an offset, because foreColorDetermined turns
			// false. Otherwise the chart's BackColor decides the text colour.
			if ((paintInfo.paintBar & PaintBar.Editing) != 0)
				bound = rc = (Rectangle)m_chart.m_protected.m_rcControl;
			else if ((paintInfo.paintBar & PaintBar.NoDebugSeek) != 0)
			{
				if ((paintInfo.paintBar & PaintBar.RubberOutline) != 0)
				{
					offset.X = m_chart.Area.layoutOffset.X - bound.Left;
					offset.Y = m_chart.Area.layoutOffset.Y - bound.Top;
				}
				else
				{
					offset.X = m_chart.m_protected.m_rcControl.left;
					offset.Y = m_chart.m_protected.m_rcControl.top;
				}
				foreColorDetermined = false;
			}
			else
				clrBack = m_chart.BackColor;
			Point logoPoint  = new Point(0, 0);
			Point year_displayPoint = new Point(0, 0);
			string imageName = "LogoSmall";
			string resouceImageName = null;
			int copyrightFontSize;
			int developedFontSize = 8;
			// Black text on light backgrounds (brightness above 0.5) and white on dark ones.
			Color foreColor = clrBack.GetBrightness() > .5f ? Color.Black : Color.White;
			string copyright = string.Format(m_chart.GetLocalizedString("DevStudioMsg"), GetProductName(m_chart));
			string developed = m_chart.GetLocalizedString("DevStudioUse");
			int lowerSection = MeasureTextHeight(gfxs, developedFontSize, copyright, bound);
			year_displayPoint.Y = bound.Top + 10 + offset.Y;
			int logoHeight = 54;
			// Width tiers: below 200 only the large logo (82 high) with 10pt text; below 600 the
			// small logo, the small caption image and 12pt text; otherwise the full caption image
			// and 14pt text.
			if (bound.Width < 200)
			{
				imageName = "Logo";
				logoHeight = 82;
				copyrightFontSize = 10;
			}
			else if (bound.Width < 600)
			{
				resouceImageName = "DevStudioSmall";
				copyrightFontSize = 12;
			}
			else
			{
				resouceImageName = "DevStudio";
				copyrightFontSize = 14;
			}
			int developedVertical = MeasureTextHeight(gfxs, copyrightFontSize, developed, bound);
			int developedTop = year_displayPoint.Y + logoHeight;
			int developedBottom = developedTop + developedVertical;
			// Example: Top 0, height 80, no offset, caption text 20 high and small logo:
			// 10+54+20=84 does not fit, so the retry without the top margin gives 54+20=74, which
			// fits. If even that fails, the logo is dropped; in both cases the caption image is
			// dropped.
			if (bound.Height < developedBottom)
			{
				imageName = "LogoSmall";
				logoHeight = 54;
				year_displayPoint.Y = bound.Top + offset.Y;
				developedTop = year_displayPoint.Y + logoHeight;
				developedBottom = developedTop + developedVertical;
				if (bound.Height < developedBottom)
				{
					imageName = null;
					logoHeight = 0;
					developedTop = year_displayPoint.Y;
					developedBottom = developedTop + developedVertical;
				}
				resouceImageName = null;
			}
			ImageAttributes imageAttr = null;
			m_mutex.WaitOne();
			Image logo = GetImageResource(imageName);
			Image developImage = GetImageResource(resouceImageName);
			int logoWidth = logo != null ? logo.Width : 0;
			Size developImageSize = developImage != null ? developImage.Size : Size.Empty;
			m_mutex.ReleaseMutex();
			Rectangle localRect = rcClientClip;
			localRect.Offset(offset);
			// The caption image is tinted by scaling its RGB channels by the text colour, so black
			// makes it black and white leaves it unchanged. Logo and caption are centred together,
			// and the caption is centred vertically against logoHeight.
			if (developImage != null)
			{
				imageAttr = new ImageAttributes();
				if (foreColor != Color.White)
				{
					ColorMatrix colorMatrix = new ColorMatrix();
					colorMatrix.Matrix00 = foreColor.R / 255.0f;
					colorMatrix.Matrix11 = foreColor.G / 255.0f;
					colorMatrix.Matrix22 = foreColor.B / 255.0f;
					imageAttr.SetColorMatrix(colorMatrix, ColorMatrixFlag.Default, ColorAdjustType.Bitmap);
				}
				int bitmapWidth = logoWidth + developImageSize.Width;
				year_displayPoint.X = bound.Left + (bound.Width - bitmapWidth) / 2 + offset.X;
				logoPoint.X = year_displayPoint.X + logoWidth;
				logoPoint.Y = year_displayPoint.Y + (logoHeight - developImageSize.Height) / 2 ;
			}
			else
				year_displayPoint.X = (bound.Left + bound.Right - logoWidth) / 2;

			gfxs.Graphics.SetClip(rcClientClip);
			// A 400x400 glow centred on the shifted rectangle's top-left corner fades from a 20%
			// contrasting colour into the background.
			Rectangle gradientSize = new Rectangle(localRect.Left - 200, localRect.Top - 200, 400, 400);
			GraphicsPath gradientPath = new GraphicsPath();
			gradientPath.AddEllipse(gradientSize);
			PathGradientBrush gradientBrush = new PathGradientBrush(gradientPath);
			gradientBrush.CenterColor = DrawingUtils.GetContrastingColor(clrBack, .2f);
			gradientBrush.SurroundColors = new Color[] { clrBack };
			gradientBrush.SetBlendTriangularShape(1.0f);
			gfxs.FillEllipse(gradientBrush, gradientSize.X, gradientSize.Y, gradientSize.Width, gradientSize.Height);
			gradientBrush.Dispose();
			gradientPath.Dispose();
			if (foreColorDetermined)
			{
				if (bound.Height < developedBottom + lowerSection)
				{
					lowerSection = 0;
					developedFontSize = 0;
				}
				Size imageSize = Size.Empty;

				// The snapshot starts as wide as logo plus caption, at a 5:3 ratio (width 300
				// gives height 180). If space is short but above 80 it is refitted; for example,
				// available 130 gives 120 high and 200 wide. Otherwise no snapshot is drawn; any
				// leftover space is split in half to move the whole block down and centre it.
				if (developImage != null && bound.Width > 200)
				{
					imageSize.Width = logoWidth + developImageSize.Width;
					imageSize.Height = imageSize.Width * 3 / 5;
					int availableVertical = bound.Height - (developedBottom + lowerSection);
					if (availableVertical - imageSize.Height < 0)
					{
						if (availableVertical > 80)
						{
							imageSize.Height = availableVertical - 10;
							imageSize.Width = imageSize.Height  * 5 / 3;
						}
						else
							imageSize = Size.Empty;
					}
					if (!imageSize.IsEmpty)
					{
						availableVertical -= imageSize.Height;
						availableVertical /= 2 ;
						year_displayPoint.Y += availableVertical;
						logoPoint.Y += availableVertical;
						developedTop += availableVertical;
						developedBottom += availableVertical;
					}
				}
				m_mutex.WaitOne();
				if (logo != null)
					gfxs.DrawImage(logo, year_displayPoint.X, year_displayPoint.Y);
				if (developImage != null)
				{
					if (imageAttr == null)
						gfxs.DrawImage(developImage, logoPoint.X, logoPoint.Y);
					else
					{
						Rectangle destRect = new Rectangle(logoPoint, developImageSize);
						gfxs.DrawImage(developImage, destRect, 0, 0, developImageSize.Width, developImageSize.Height, GraphicsUnit.Pixel, imageAttr);
						imageAttr.Dispose();
					}
				}
				m_mutex.ReleaseMutex();
				if (!imageSize.IsEmpty)
				{
					IAdornment adornment = null;
					Color chartBackupColor = Color.Empty;
					ContainerFrame chart = m_chart.Area;
					bool restore = false;
					// The snapshot is exported only once, with the original adornment and the
					// layer controls in place. It is exported transparent at 4x size; on any
					// exception it is exported again with the chart's colour at 2x. Invalid marks
					// are cleared for the export and set again afterwards.
					if (m_dynamicImage == null)
					{
						restore = true;
						adornment = chart.currentAdornment;
						chartBackupColor = m_chart.m_backColor;
						chart.backAdornment = m_adornment;
						chart.currentAdornment = null;
						UseLayerControls(chart);
						m_chart.m_licenseMgr.ClearInvalid();
						try 
						{
							m_chart.m_backColor = Color.Transparent;
							m_chart.ExportSize = new Size(imageSize.Width * 4, imageSize.Height * 4);
							m_dynamicImage = m_chart.GetExportedImage((string)null);
						}
						catch
						{
							m_chart.m_backColor = chartBackupColor;
							m_chart.ExportSize = new Size(imageSize.Width * 2, imageSize.Height * 2);
							m_dynamicImage = m_chart.Export((string)null);
						}
						m_chart.m_licenseMgr.MarkInvalid();
					}

					// Centred under the logo and caption block, starting at the caption text's
					// bottom edge.
					int x_display = year_displayPoint.X + (logoWidth + developImageSize.Width - imageSize.Width) / 2;
					Rectangle destRect2 = new Rectangle(x_display, developedBottom, imageSize.Width, imageSize.Height);
					gfxs.DrawImage(m_dynamicImage, destRect2);
					if (restore)
					{
						chart.backAdornment = this;
						chart.currentAdornment = adornment;
						UseChartControls(chart);
						m_chart.m_backColor = chartBackupColor;
						m_chart.ExportSize = Size.Empty;
						m_chart.Area.RecalcLayout(null, LayoutFlag.All);
					}
				}
				DrawText(gfxs, rc, developedTop, copyrightFontSize, developed, foreColor, offset);
				DrawText(gfxs, rc, -1, developedFontSize, copyright, foreColor, offset);
			}

			gfxs.Graphics.ResetClip();
			return AdornmentFlags.DrawDirect;
		}

		#endregion
		#region IDisposable Members

		void IDisposable.Dispose()
		{
		}
		#endregion
		#region IUIObject Members

		HitType IUIObject.HitType
		{
			get
			{
				return HitType.None;
			}
		}
		Link m_link;
		/// <summary>
		/// For the tooltip, a Link to the upgrade page is created on first request and cached;
		/// every other value type returns null.
		/// </summary>
		object IUIObject.GetValue(UIValue type)
		{
			if (type == UIValue.ToolTip)
			{
				if (m_link == null)
				{
					m_link = new Link();
					m_link.Url = "http://" + GetUpgradeUrl(m_chart);
				}
				return m_link;
			}
			return null;
		}
		bool IUIObject.MouseTrack(int x, int y)
		{
			return false;
		}
		int IUIObject.GetCommandMenu(object parameter, int firstIndex, int count)
		{
			return -1;
		}
		void IUIObject.OnCommandEvent(object parameter, CommandsEventArgs args)
		{
		}
		string IUIObject.GetString(UIString type)
		{
			return null;
		}
		/// <summary>
		/// Reads a "key=value;" pair from the license extra data. For example, with
		/// "DSN=Foo;DSU=bar" and key DSN it returns "Foo", and a last pair with no ';' runs to the
		/// end. Null data or a missing key returns defValue.
		/// </summary>
		static string DevUpgradeInfo(ChartCore chart, string version, string defValue)
		{
			string info = chart.m_licenseMgr.ExtraData;
			string versionString = string.Format("{0}=", version);
			int keyLength = versionString.Length;
			int start = info == null ? -1 : info.IndexOf(versionString);
			if (start == -1) return defValue;
			start += keyLength;
			int end = info.IndexOf(';', start);
			if (end == -1) end = info.Length;
			return info.Substring(start, end - start);
		}
		internal static string GetUpgradeUrl(ChartCore chart)
		{
			return DevUpgradeInfo(chart, "DSU", "www.charts-vendor.example/upgradedevstudio/");
		}
		internal static string GetProductName(ChartCore chart)
		{
			return DevUpgradeInfo(chart, "DSN", "Example Vendor");
		}

		/// <summary>
		/// Verdana at the given point size: size 0 gives 0, null content gives one line's height,
		/// and other text gives its wrapped height at the bound width, truncated to int.
		/// </summary>
		private int MeasureTextHeight(IGraphicsEx gfxs, int fontSize, string content, Rectangle bound)
		{
			if (fontSize == 0) return 0;
			Font ft = new Font("Verdana", fontSize);
			int verticalSection;
			if (content == null) verticalSection = (int)ft.GetHeight(gfxs.Graphics);
			else verticalSection = (int)gfxs.Graphics.MeasureString(content, ft, bound.Width).Height;
			ft.Dispose();
			return verticalSection ;
		}
		/// <summary>
		/// A negative top aligns text to the bottom of bound. Otherwise top moves bound down
		/// without changing its height, and text wider than bound is left-aligned so its start
		/// stays visible.
		/// </summary>
		internal void  DrawText(IGraphicsEx gfxs, Rectangle bound, int top, int fontSize, string content, Color foreColor, Point offset)
		{
			if (fontSize == 0) return;
			Font ft = new Font("Verdana", fontSize);
			Brush brush = new SolidBrush(foreColor);
			StringFormat format = new StringFormat();
			Size size = gfxs.MeasureString(content, ft).ToSize();
			format.Alignment = StringAlignment.Center;
			if (top < 0)
				format.LineAlignment = StringAlignment.Far;
			else
			{
				bound.Y = top;
				if (size.Width > bound.Width)
					format.Alignment = StringAlignment.Near;
			}

			gfxs.DrawString(content, ft, brush, bound, format);
			format.Dispose();
			brush.Dispose();
			ft.Dispose();
		}

		#endregion
	}
}
