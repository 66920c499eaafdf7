namespace SysaVo.ChartFX {
  using System;
  using System.Drawing;
  using System.Drawing.Drawing2D;
  using System.Collections;
  using System.ComponentModel;
  using SysaVo.ChartFX.Base;


  /// <summary>
  /// Control how DataPoints are drawn
  /// </summary>
  public class PointAttributes : MarshalByRefObject, IPersistable, IRequiresDisplayInfo, IDisposable, IUIObject, ILink {

    #region Members
    internal Hashtable AttributeTable;
    internal GlobalAttributes GlobalAttributes;
    internal int SeriesIndex;
    internal int PointIndex;
    bool m_bDiscard = false;
    /// <summary>
    /// Bits of the base type mask that an override of TypeMask never replaces; ApplyToBase keeps
    /// these from the base and takes all other bits from the stored override.
    /// </summary>
    const int PreservedTypeBits = 0x705F5F00;
    #endregion

    #region Construction
    /// <summary>
    /// Initializes a new PointAttributes instance. This instance can be
    /// customized and affect serie or a point.
    /// </summary>
    /// <example>
    /// This sample shows the small image with an extended red border
    /// around point 1.
    /// <code language='C#'>
    /// PointAttributes pointAttr = new PointAttributes();
    /// pointAttr.Color = Color.Cyan;
    /// pointAttr.Picture = &#95;image;
    /// pointAttr.LineWidth = 4;
    /// pointAttr.BorderColor = Color.Red;
    /// Chart1.Series[0].Points[1].Attributes = pointAttr;
    /// </code>
    /// </example>
    public PointAttributes() {}
    /// <summary>
    /// Initializes a new PointAttributes instance with global attributes
    /// taken from the specified chart.
    /// </summary>
    /// <param name="chart">chart, indicating where to assign / retrieve
    /// default attribute values from.</param>
    public PointAttributes(ChartCore chart) : this(chart.ade) {}
    internal PointAttributes(GlobalAttributes globalAttributes) {
      GlobalAttributes = globalAttributes;
    }
    /// <summary>
    /// Passes every stored override value to NoOp. The table itself is kept.
    /// </summary>
    void IDisposable.Dispose() {
      if (AttributeTable != null) {
        foreach (DictionaryEntry de in AttributeTable)
          DrawingUtils.NoOp(de.Value);
      }
    }
    void IRequiresDisplayInfo.SetDisplayInfo(IDisplayInfo display) {
      ApplyDisplayInfo(display);
    }
    /// <exclude/>
    internal void ApplyDisplayInfo(IDisplayInfo display) {
      this.GlobalAttributes = ((ChartDisplayInfo)display).OwnerChart.ade;
      this.m_bDiscard = false;
      if (AttributeTable != null) {
        object mf = AttributeTable[AttributeCode.Multi];
        if (mf != null) {
          GlobalAttributes.aut |= (MultiFlag)mf;
          AttributeTable.Remove(AttributeCode.Multi);
        }
      }
    }
    #endregion

    #region IUIObject
    /// <summary>
    /// This object reports itself only for UIValue.AttributesBase. It offers no menu, no mouse
    /// tracking and no strings.
    /// </summary>
    HitType IUIObject.HitType { get { return HitType.AttributesBase; }}
    object IUIObject.GetValue(UIValue uiValue) {
      switch (uiValue) {
      case UIValue.AttributesBase : return this;
      default : return null;
      }
    }
    bool IUIObject.MouseTrack(int extra, int flags) { return false; }
    int IUIObject.GetCommandMenu(object uiSource, int mainMenu, int locationFlags)
      { return -1; }
    void IUIObject.OnCommandEvent(object uiSource, CommandsEventArgs e) { }
    string IUIObject.GetString(UIString id) { return null; }
    #endregion

    #region ILink
    string ILink.Target {
      // Reading Target does not create a link and returns null when none is stored. Setting it
      // goes through Link, which creates one first.
      get { ILink lnk = GetAttribute(AttributeCode.Link) as ILink; return lnk == null ? null : lnk.Target; }
      set {
        ILink lnk = Link;
        if (lnk != null)
          lnk.Target = value;
      }
    }

    /// <summary>
    /// The chart-level resolver is tried first, with this instance's link or, when there is none,
    /// the chart default. Only if it returns null is the link's own FinalUrl used, and the chart
    /// default is used only when the instance has a series or point index.
    /// </summary>
    string ILink.FinalUrl {
      get {
        Link def = GlobalAttributes.auv.acs;
        Link ll = GetAttribute(AttributeCode.Link) as Link;
        string s;
        s = GlobalAttributes.auv.G2(ll == null ? def : ll, SeriesIndex, PointIndex);
        if (s != null)
          return s;
        ILink lnk = ll;
        if (ll == null)
          if (SeriesIndex != -1 || PointIndex != -1)
            lnk = def;
        return lnk == null ? null : lnk.FinalUrl;
      }
    }

    bool ILink.Reload {
      // Without a stored link, Reload is false.
      get { ILink lnk = GetAttribute(AttributeCode.Link) as ILink; return lnk == null ? false : lnk.Reload; }
    }
    #endregion

    #region PropBag members
    /// <summary>
    /// Set an attribute value. Use null object to reset a value. This method
    /// is useful when Advanced attribute dialog option is desired.
    /// </summary>
    protected internal virtual bool SetAttribute(AttributeCode attributeCode, object attributeValue) {
      // A null value removes the override so the getter falls back to the chart-wide default. The
      // method returns true only when the table ends up empty and is dropped; that early return
      // skips the change notification.
      if (attributeValue == null) {
        if (AttributeTable == null)
          return true;
        AttributeTable.Remove (attributeCode);
        if (AttributeTable.Count == 0) {
          AttributeTable = null;
          return true;
        }
        return false;
      } else {
        if (AttributeTable == null)
          AttributeTable = new Hashtable();
        AttributeTable [attributeCode] = attributeValue;

        // The flag for this attribute goes straight to the chart when one is attached and not
        // discarded. Otherwise it is accumulated in the table under AttributeCode.Multi until
        // ApplyDisplayInfo merges it.
        MultiFlag mf = GlobalAttributes.FlagFor(attributeCode);
        if (GlobalAttributes != null && !m_bDiscard)
          GlobalAttributes.aut |= mf;
        else {
          object oem = AttributeTable [AttributeCode.Multi];
          if (oem != null)
            mf |= (MultiFlag) oem;
          AttributeTable [AttributeCode.Multi] = mf;
        }
      }
      // Change notification fires only while the instance is attached and not discarded.
      if (GlobalAttributes != null && !m_bDiscard)
        GlobalAttributes.auv.OnAttributesChanged (EventArgs.Empty);
      return false;
    }
    /// <summary>
    /// Retrieve an attribute value.
    /// </summary>
    protected internal virtual object GetAttribute(AttributeCode attributeCode) {
      // Null means no override is stored for this code, and callers then fall back to defaults.
      if (null != AttributeTable) {
        object attrValue = AttributeTable [attributeCode];
        return attrValue;
      } else {
        return null;
      }
    }

    /// <exclude/>
    internal bool ApplyToBase (AttributesBase ab) {
      if (AttributeTable == null)
        return false;

      bool bDirty = false;
      ab.m_source = this;
      AttributeCode ac;
      object oValue;
      foreach (DictionaryEntry de in AttributeTable) {
        ac = (AttributeCode) de.Key;
        oValue = de.Value;
        switch (ac) {
        // Merge rule: bits inside PreservedTypeBits come from the base mask and every other bit
        // comes from the override. For example, if a base bit inside the mask is set and the
        // override clears it, the result still has it set.
        case AttributeCode.TypeMask: ab.m_dwTypeMask = (ChartType) (((int) ab.m_dwTypeMask & PreservedTypeBits) | ((int) (ChartType) oValue & ~PreservedTypeBits)); break;
        case AttributeCode.CylSides: ab.m_nCylSides = (short) oValue; break;
        case AttributeCode.MarkerShape: ab.m_nMarkerShape = (MarkerShape) oValue; break;
        case AttributeCode.MarkerSize: ab.m_nMarkerSize = (short) oValue; break;
        case AttributeCode.Picture: ab.m_image = (System.Drawing.Image) oValue; break;
        case AttributeCode.Volume: ab.m_nVolume = (short) oValue; break;
        case AttributeCode.LineWidth: ab.m_Border.Width = (short) oValue; break;
        case AttributeCode.LineStyle: ab.m_Border.DashStyle = (DashStyle) oValue; break;
        case AttributeCode.BorderColor: ab.m_Border.Color = (Color) oValue; break;
        case AttributeCode.PointLabelAlign: ab.m_wLabelAlign = (DT) oValue; break;
        case AttributeCode.PointLabelAngle: ab.m_nLabelAngle = (short) oValue; break;
        case AttributeCode.Scheme: ab.m_nScheme = (Scheme) oValue; break;
        case AttributeCode.BorderEffect: ab.m_nBorderEffect = (BorderEffect) oValue; break;
        case AttributeCode.Color: ab.m_clrFore = (Color) oValue; break;
        case AttributeCode.AlternateColor: ab.m_clrBack = (Color) oValue; break;
        case AttributeCode.Link: ab.m_link = (ILink) oValue; break;
        case AttributeCode.Smooth: ab.m_nSmoothFlags = (SmoothFlags) oValue; break;
        case AttributeCode.MarkerStep: ab.m_nMarkerStep = (short) oValue; break;
        // The stored bool maps to Stacked.Simple or Stacked.None. No other stacking mode can come
        // from an override.
        case AttributeCode.Stacked: ab.m_nStacked = ((bool) oValue) ? Stacked.Simple : Stacked.None; break;
        // The stored axis is a short, which is resolved to an axis object through the chart.
        case AttributeCode.Axis: ab.m_axis = GlobalAttributes.auv.adc.KB((short) oValue); break;
        case AttributeCode.Gallery: ab.m_nGallery = (Gallery) oValue; break;
        case AttributeCode.Pattern: ab.m_nPattern = (short) oValue; break;
        // This flag is set from the negation of the stored bool, as is ExtendedAttributes on the
        // next line. PointLabels and InternalBorder are set directly.
        case AttributeCode.HiddenInLegend: ab.SetTypeFlag(ChartType.HiddenInLegend, !((bool) oValue)); break;
        case AttributeCode.ExtendedAttributes: ab.SetTypeFlag(ChartType.ExtendedAttributes, !((bool) oValue)); break;
        case AttributeCode.PointLabels: ab.SetTypeFlag(ChartType.PointLabels, ((bool) oValue)); break;
        case AttributeCode.SeparateSlice: ab.m_nSeparateSlice = (short) oValue; break;
        case AttributeCode.PointLabelColor: ab.m_clrLabel = (Color) oValue; break;
        case AttributeCode.PointLabelFont: ab.m_fontLabel = (System.Drawing.Font) oValue; break;
        case AttributeCode.LineStartCap: ab.m_Border.StartCap = (LineCap) oValue; break;
        case AttributeCode.LineEndCap: ab.m_Border.EndCap = (LineCap) oValue; break;
        case AttributeCode.InternalBorder: ab.SetTypeFlag(ChartType.InternalBorder, ((bool) oValue)); break;
        // Any code that is not listed throws. Tag and Multi are listed after this line and are
        // deliberately ignored.
        default : throw new Exception("Unknown Series/Point AttributeCode");
        case AttributeCode.Tag : break;
        case AttributeCode.Multi : break;
        }
        bDirty = true;
      }
      return bDirty;
    }

    /// <summary>
    /// Saves or loads one attribute value according to its stored type, and returns whether a value
    /// was written or read. When saving, value holds the attribute; when loading, it receives the
    /// result and is left untouched when nothing was found.
    /// </summary>
    private bool DM (bool saving, IPersistBase pers, string pn, ref object value, Type t, AttributeCode ac) {
      bool bDirty;
      if (t == typeof(short)) {
        short sv;
        if (saving)
          sv = (short) value;
        else
          sv = 0;
        // The default passed to Serialize is always different from the value itself, so the value
        // is never treated as a default. In an unchecked context, 32767 + 1 wraps to -32768, which
        // still differs.
        bDirty = pers.Serialize(pn, ref sv, (short) (sv + 1));
        if (bDirty)
          value = sv;
      } else if (t == typeof(bool)) {
        bool bv;
        if (saving)
          bv = (bool) value;
        else
          bv = false;
        // Passing the negation as the default makes it differ from the value for both true and
        // false.
        bDirty = pers.Serialize(pn, ref bv, !bv);
        if (bDirty)
          value = bv;
      } else if (t == typeof(Color)) {
        Color cv;
        if (saving)
          cv = (Color) value;
        else
          cv = Color.Black;
        // The default is Color.Empty. Loading starts from Black, which is not Empty.
        bDirty = pers.Serialize(pn, ref cv, Color.Empty);
        if (bDirty)
          value = cv;
      } else if (t == typeof(string)) {
        // The object is passed as a string with string.Empty as its default.
        string sv = saving ? (string) value : null;
        bDirty = pers.Serialize(pn, ref sv, string.Empty);
        if (bDirty)
          value = sv;
      } else if (t == typeof(Image)) {
        Image iv = saving ? (Image) value : null;
        bDirty = pers.Serialize(pn, ref iv, ObjFlags.None);
        if (bDirty)
          value = iv;
      } else if (t == typeof(Font)) {
        Font fv = saving ? (Font) value : null;
        // SerializeAsFont returns the font rather than a flag, so "dirty" means a non-null font
        // that is not the same reference as the incoming value.
        fv = (Font) pers.SerializeAsFont(pn, fv, ObjFlags.None);
        bDirty = fv != null && fv != value;
        value = fv;
      } else if (t.IsEnum) {
        Enum ev;
        if (saving)
          ev = (Enum) value;
        else
          ev = (Enum) Enum.Parse(t, Enum.GetNames(t)[0]);
        // The shared Unset sentinel (-1) is the default for every enum type. The result of
        // Serialize replaces value and counts as dirty only when it is non-null and differs from
        // the starting value.
        value = pers.Serialize(pn, ev, (Enum) SentinelValue.Unset);
        bDirty = value != null && ev != value;
      } else if (t == typeof(object)) {
        // Values of type object, such as Tag, are stored through their string form. After loading,
        // they come back as a string and not as the original type.
        string sv = saving ? value.ToString() : null;
        bDirty = pers.Serialize(pn, ref sv, string.Empty);
        if (bDirty)
          value = sv;
      } else {
        // Files below version 21 stored the link as a plain URL string. Such a string is wrapped
        // in a new Link with only Url set.
        if (ac == AttributeCode.Link && pers.FileVersion < 21) {
          string link = null;
          bDirty = pers.Serialize(pn, ref link, string.Empty);
          if (bDirty) {
            Link newLink = new Link();
            newLink.Url = link;
            value = newLink;
          }
          return bDirty;
        }
        // Any other reference type is serialized as an object and always reported as dirty.
        value = pers.Serialize(pn, value, (string) null, ObjFlags.None);
        bDirty = true;
      }
      return bDirty;
    }
    /// <summary>
    /// Serialize attributes.
    /// </summary>
    protected internal void SerializeAttributes(bool saving, IPersistBase pers) {
      AttributeCode ac;
      object value;
      int count = 0;
      string pn = null;
      bool named = (pers.Flags & PersFlags.Named) != 0;
      System.Globalization.CultureInfo ci = pers.Culture;
      if (saving) {
        if (!named) {
          if (AttributeTable != null)
            count = AttributeTable.Count;
          // The count is written even when it is 0, so an unnamed reader always finds a count
          // first.
          pers.Serialize(null, ref count, 0);
        }
        if (AttributeTable == null)
          return;
        foreach (DictionaryEntry de in AttributeTable) {
          ac = (AttributeCode) de.Key;
          value = de.Value;
          if (named)
            pn = ac.ToString(ci);
          else
            pers.Serialize(null, ac, (Enum) null);
          if ((int) ac < m_types.Length)
            DM(saving, pers, pn, ref value, m_types[(int) ac], ac);
        }
      } else {
        // Loading replaces all existing overrides. It does not merge with them.
        if (AttributeTable == null)
          AttributeTable = new Hashtable();
        else
          AttributeTable.Clear();

        count = 0;
        if (named)
          count = m_types.Length;
        else
          pers.Serialize(null, ref count, 0);

        for (int i = 0; i < count; i++) {
          ac = (AttributeCode) 0;
          value = null;
          if (named) {
            ac = (AttributeCode) i;
            pn = ac.ToString(ci);
            // In the named layout, a code that is absent from the stream is simply skipped.
            if (!DM(saving, pers, pn, ref value, m_types[i], ac))
              continue;
          } else {
            ac = (AttributeCode) (object) pers.Serialize(null, ac, (Enum) null);
            if ((int) ac >= m_types.Length)
              continue;
            DM(saving, pers, null, ref value, m_types[(int) ac], ac);
          }
          // LinkDataSource is stored as a bool. It is converted into Link.RequiresPostback on the
          // existing link, or on a new Link, and that link is stored under the Link code instead.
          if (ac == AttributeCode.LinkDataSource) {
            Link lnk = GetAttribute(AttributeCode.Link) as Link;
            bool b = (bool) value;
            if (lnk == null) {
              lnk = new Link();
            }
            ac = AttributeCode.Link;
            value = lnk;
            lnk.RequiresPostback = b;
          }
          // Named loads go through SetAttribute, so change notifications and MultiFlag handling
          // run. Unnamed loads write the table directly and skip both.
          if (named)
            SetAttribute(ac, value);
          else
            AttributeTable[ac] = value;
        }
      }
    }

    void IPersistable.Serialize(bool bSaving, IPersistBase pb) {
      SerializeAttributes(bSaving, pb);
    }
    #endregion

    #region Properties
    /// <summary>
    /// Sets or gets a combination of values defining how the 
    /// chart is displayed. Assign the ChartType enumerated type values
    /// to present the chart in the desired display form. 
    /// Applicable to the entire Chart and some to a DataSlot or DataPoint.
    /// </summary>
    /// <example>
    /// This sample shows how to set the default chart type and
    /// customize the way individual series are displayed.
    /// <code language='C#'>
    /// Chart1.ChartData.DataSlots[0].Attributes.TypeMask = ChartType.Line;
    /// Chart1.ChartData.DataSlots[1].Attributes.TypeMask = ChartType.Bar | ChartType.Area;
    /// Chart1.ChartData.Slots[2].Attributes.TypeMask = ChartType.Bar;
    /// Chart1.ChartData.Slots[3].Attributes.TypeMask = ChartType.Pie;
    /// </code>
    /// <code lang='Vb.Net'>
    /// Chart1.ChartData.DataSlots(0).Attributes.TypeMask = ChartType.Line
    /// Chart1.ChartData.DataSlots(1).Attributes.TypeMask = ChartType.Bar | ChartType.Area
    /// Chart1.ChartData.Slots(2).Attributes.TypeMask = ChartType.Bar
    /// Chart1.ChartData.Slots(3).Attributes.TypeMask = ChartType.Pie
    /// </code>
    /// <code lang='Jscript'>
    /// Chart1.ChartData.DataSlots[0].Attributes.TypeMask = ChartType.Line;
    /// Chart1.ChartData.DataSlots[1].Attributes.TypeMask = ChartType.Bar | ChartType.Area;
    /// Chart1.ChartData.Slots[2].Attributes.TypeMask = ChartType.Bar;
    /// Chart1.ChartData.Slots[3].Attributes.TypeMask = ChartType.Pie;
    /// </code>
    /// </example>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public ChartType TypeMask {
      // Every getter below follows the same rule: a stored override wins, and otherwise the
      // chart-wide value from GlobalAttributes is returned.
      get { object tm = GetAttribute(AttributeCode.TypeMask); return tm == null ? GlobalAttributes.m_dwTypeMask : (ChartType) tm; }
      // A chart-type change requests the widest set of refresh flags, including a view
      // recalculation.
      set { SetAttribute(AttributeCode.TypeMask, value); NotifySetProp((SetPropFlag)(PropFlags.PageRecalc | PropFlags.Refresh | PropFlags.Invalidate | PropFlags.RecalcView)); }
    }
    /// <summary>
    /// Sets or gets the point cylinder sides for cylindrical chart type. Only 0
    /// or values whose absolute value is greater than 3 are accepted; other
    /// values are ignored.
    /// </summary>
    /// <example>
    /// This sample shows how to set the default CylinderSides amount and
    /// customize the way it displayed on one of the points.
    /// <code language='C#'>
    /// Chart1.ChartArea.CylSides = 4;
    /// Chart1.Series[0].Points[0].Attributes.CylSides = -6;
    /// </code>
    /// <code lang='Vb.Net'>
    /// Chart1.ChartArea.CylSides = 4
    /// Chart1.Series(0).Points(0).Attributes.CylSides = -6
    /// </code>
    /// <code lang='Jscript'>
    /// Chart1.ChartArea.CylSides = 4;
    /// Chart1.Series(0).Points(0).Attributes.CylSides = -6;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public short CylSides {
      get { object cs = GetAttribute(AttributeCode.CylSides); return cs == null ? GlobalAttributes.m_nCylSides : (short) cs; }
      set {
        // Only 0 or values with an absolute value above 3 are kept. For example, 3 and -2 are
        // ignored without a notification, while -4 and 6 are stored.
        if (value == 0 || Math.Abs (value) > 3) {
          SetAttribute (AttributeCode.CylSides, value);
          NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
        }
      }
    }
    /// <summary>
    /// Sets or gets a Boolean value specifying whether borders are
    /// rendered. This only affects surface-oriented chart types that
    /// use the "fill" brush to render the chart such Bar, Column, 
    /// Pie, Area charts among others.
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Chart1.Series [0].Attributes.Border = false;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public bool Border {
      // Border is the negation of the ExtendedAttributes flag, both for the stored override and
      // for the chart-wide fallback.
      get { object b = GetAttribute(AttributeCode.ExtendedAttributes); return b == null ? !GlobalAttributes.IsType(ChartType.ExtendedAttributes) : (bool) b; }
      set {
        SetAttribute (AttributeCode.ExtendedAttributes, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets the color used to render backdrop, border and 
    /// interior border. 
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.BorderColor = Color.Blue;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public Color BorderColor {
      get { object bc = GetAttribute(AttributeCode.BorderColor); return bc == null ? GlobalAttributes.auv.BorderColor: (Color) bc; }
      set {
        SetAttribute (AttributeCode.BorderColor, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Integer value indicating the line width, in pixels, used
    /// to render series and points. 
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.LineWidth = 3;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public short LineWidth {
      get { object lw = GetAttribute(AttributeCode.LineWidth); return lw == null ? (short) GlobalAttributes.m_Border.Width : (short) lw; }
      set {
        SetAttribute (AttributeCode.LineWidth, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// DashStyle is an enumerated value that indicates the line
    /// style used for series and points. 
    /// </summary>
    /// <example>
    /// This sample shows how to display thick red dashed lines
    /// in the chart by customizing appropriate attributes.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.LineWidth = 3; // thick lines
    /// Chart1.Series[0].Attributes.BorderColor = Color.Red; // red lines
    /// Chart1.Series[0].Attributes.LineStyle = DashStyle.Dot; // dashed lines
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public DashStyle LineStyle {
      get { object ls = GetAttribute(AttributeCode.LineStyle); return ls == null ? GlobalAttributes.m_Border.DashStyle : (DashStyle) ls; }
      set {
        SetAttribute (AttributeCode.LineStyle, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets a LineCap enumerated value indicating the
    /// start cap on rendering line series or points.
    /// </summary>
    /// <example>
    /// These samples show how to customize line caps.
    /// <code language='Cs'>PointAttributes pa = new PointAttributes ();
    /// pa.LineStartCap = LineCap.Square;</code>
    /// <code language='Vb'>Dim pa As New PointAttributes ()
    /// pa.LineStartCap = LineCap.Square</code>
    /// <code language='Jscript'>var pa = new PointAttributes ();
    /// pa.LineStartCap = LineCap.Square;</code>
    /// </example>
    [NotifyParentProperty(true)]
    [DefaultValue(LineCap.Flat)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public LineCap LineStartCap {
      get { object cap = GetAttribute(AttributeCode.LineStartCap); return cap == null ? GlobalAttributes.m_Border.StartCap : (LineCap) cap; }
      set {
        SetAttribute (AttributeCode.LineStartCap, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets a LineCap enumerated value indicating the
    /// end cap on rendering line series or points.
    /// </summary>
    /// <example>
    /// These samples show how to customize line caps.
    /// <code language='Cs'>PointAttributes pa = new PointAttributes ();
    /// pa.LineEndCap = LineCap.Square;</code>
    /// <code language='Vb'>Dim pa As New PointAttributes ()
    /// pa.LineEndCap = LineCap.Square</code>
    /// <code language='Jscript'>var pa = new PointAttributes ();
    /// pa.LineEndCap = LineCap.Square;</code>
    /// </example>
    [NotifyParentProperty(true)]
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [DefaultValue(LineCap.Flat)]
    [Browsable(false)]
    public LineCap LineEndCap {
      get { object cap = GetAttribute(AttributeCode.LineEndCap); return cap == null ? GlobalAttributes.m_Border.EndCap : (LineCap) cap; }
      set {
        SetAttribute (AttributeCode.LineEndCap, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets an enumerated value specifying the type of shape to use 
    /// when rendering markers at each point. The default shape is determined
    /// by the chart type.
    /// </summary>
    /// <example>
    /// This sample shows how various marker shapes are applied to
    /// each series. It also shows how to use the PointAttributes object
    /// to customize appearance of a chart.
    /// <code language='C#'>
    /// PointAttributes ptAttr = new PointAttributes();
    /// ptAttr.MarkerShape = MarkerShape.Diamond; // diamond shaped markers;
    /// ptAttr.MarkerColor = Color.Red; // in red color
    /// ptAttr.MarkerSize = 10; // and 10 pixels in size
    /// Chart1.Series[0].Points[8].Attributes = ptAttr; // point 9 is customized this way.
    /// 
    /// Chart1.Series[2].Attributes.MarkerShape = MarkerShape.Dot;
    /// Chart1.Series[2].Attributes.MarkerSize = 6;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public MarkerShape MarkerShape {
      get { object ms = GetAttribute(AttributeCode.MarkerShape); return ms == null ? GlobalAttributes.m_nMarkerShape : (MarkerShape) ms; }
      set {
        SetAttribute (AttributeCode.MarkerShape, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Gets or sets the scheme to be applied to filled series to enhance contrast and 
    /// volume associated with the color. 
    /// </summary>
    /// <example>
    /// Sometimes, default color scheme won't produce satisfied results. For example, for more 
    /// than 20 series, the color cycling white-red-black-white-red-black may be disappointing 
    /// and non-contrasting in some cases.
    /// Hence, a user may choose DataPalleteColors mode, e.g.:
    /// <code language='C#'>
    /// Chart1.Palette = Palette.Dark3;
    /// Chart1.AllSeries.Scheme = Scheme.DataPaletteColors;
    /// </code>
    /// <code language='Vb'>
    /// Chart1.Palette = Palette.Dark3
    /// Chart1.AllSeries.Scheme = Scheme.DataPaletteColors
    /// </code>
    /// <code language='Jscript'>
    /// Chart1.Palette = Palette.Dark3;
    /// Chart1.AllSeries.Scheme = Scheme.DataPaletteColors;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public Scheme Scheme {
      get { object s = GetAttribute(AttributeCode.Scheme); return s == null ? GlobalAttributes.m_nScheme : (Scheme) s; }
      set {
        SetAttribute (AttributeCode.Scheme, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Gets or sets the size to use when rendering markers.
    /// </summary>
    /// <example>
    /// This sample shows how to increase the marker size from the current
    /// setting.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.MarkerSize += 2;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public short MarkerSize {
      get { object ms = GetAttribute(AttributeCode.MarkerSize); return ms == null ? GlobalAttributes.m_nMarkerSize : (short) ms; }
      set {
        SetAttribute (AttributeCode.MarkerSize, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets a value indicating how much of the current series is 
    /// occupying a row ranging from 0 to 100 percent. Use this value to 
    /// create custom chart types.
    /// </summary>
    /// <example>
    /// This sample shows how to customize the way values are displayed
    /// by adjusting the ZeroAtValue, ZeroAtRow, and Volume settings
    /// for a particular series.
    /// <code language='C#'>
    /// Chart1.ChartArea.ZeroAtValue = 5; // some fixed value as baseline.
    /// Chart1.Series[0].Attributes.Volume = 15; // fyi: 15% is used by default
    /// // a bar starts at height = 2 * (5-0) and ends at 2*(25-5) where 0 is the minimum value in the data
    /// Chart1.Series[1].Attributes.ZeroAtRow = 6;
    /// Chart1.Series[1].Attributes.Volume = 80; // bar attaches to the bottom of the row and is 20% in height of chart width
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public short Volume {
      get { object v = GetAttribute(AttributeCode.Volume); return v == null ? GlobalAttributes.m_nVolume : (short) v; }
      set {
        // Clamped to the range 0 to 100 before storing: 150 becomes 100 and -5 becomes 0.
        SetAttribute (AttributeCode.Volume, Math.Max ((short) 0, Math.Min (value, (short) 100)));
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets a value indicating whether values are 
    /// displayed along with the current series. 
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Chart1.Series[2].Attributes.PointLabels = true;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public bool PointLabels {
      get { object pl = GetAttribute(AttributeCode.PointLabels); return pl == null ? GlobalAttributes.IsType(ChartType.PointLabels) : (bool) pl; }
      set {
        SetAttribute (AttributeCode.PointLabels, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets an enumerated value indicating where point labels
    /// values are drawn relative to a point. 
    /// </summary>
    /// <example>
    /// This sample shows how to set default angle and position
    /// of labels for all series and a specific point.
    /// <code language='C#'>
    /// // text is at the top of each bar
    /// Chart1.ChartData.SeriesAttributes.PointLabelAlign = LabelAlign.Top;
    /// Chart1.ChartData.SeriesAttributes.PointLabelAngle = -90; // rotated 90 degrees
    /// // show a text value, e.g. for this 2nd bar
    /// Chart1.LegendBox.Values(0).String = "Really BIG Number!";
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public LabelAlign PointLabelAlign {
      // The chart-wide label alignment is stored in another type and cast to LabelAlign.
      get { object la = GetAttribute(AttributeCode.PointLabelAlign); return la == null ? (LabelAlign) GlobalAttributes.m_wLabelAlign : (LabelAlign) la; }
      set {
        SetAttribute (AttributeCode.PointLabelAlign, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Sets or gets the angle used to rotate point label values.
    /// </summary>
    /// <example>
    /// This sample shows how to set default angle and position
    /// of labels for all series and a specific point.
    /// <code language='C#'>
    /// // text is at the top of each bar
    /// Chart1.ChartData.SeriesAttributes.PointLabelAlign = LabelAlign.Top;
    /// Chart1.ChartData.SeriesAttributes.PointLabelAngle = -90; // rotated 90 degrees
    /// // show a text value, e.g. for this 2nd bar
    /// Chart1.LegendBox.Values(0).String = "Really BIG Number!";
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public short PointLabelAngle {
      get { object la = GetAttribute(AttributeCode.PointLabelAngle); return la == null ? GlobalAttributes.m_nLabelAngle : (short) la; }
      set {
        SetAttribute (AttributeCode.PointLabelAngle, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets the Color used to denote point label values.
    /// </summary>
    /// <example>
    /// This sample shows how to set default color to use when
    /// rendering point labels along with the chart and 
    /// to set the color of point labels for a specific point.
    /// <code language='C#'>
    /// Chart1.ChartData.SeriesAttributes.PointLabelColor = Color.Red;
    /// Chart1.ChartData.DataPoints[2, 0].Attributes.PointLabelColor = Color.Blue;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public Color PointLabelColor {
      get { object c = GetAttribute(AttributeCode.PointLabelColor); return c == null ? GlobalAttributes.auv.PointLabelColor : (Color) c; }
      set {
        SetAttribute (AttributeCode.PointLabelColor, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets the Font used to denote point label values.
    /// </summary>
    /// <example>
    /// This sample shows how to set default font to use when
    /// rendering point labels along with the chart and
    /// to set the font of point labels for a specific point.
    /// <code language='C#'>
    /// Chart1.ChartData.SeriesAttributes.PointLabelFont = new System.Drawing.Font("Times New Roman", 14, System.Drawing.FontStyle.Italic);
    /// Chart1.ChartData.DataPoints[2, 0].Attributes.PointLabelFont = new System.Drawing.Font("Tahoma", 18);
    /// 
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public Font PointLabelFont {
      get { object f = GetAttribute(AttributeCode.PointLabelFont); return f == null ? GlobalAttributes.m_fontLabel: (Font) f; }
      set {
        // The old font is passed to NoOp before it is replaced, just as Dispose passes every
        // stored value.
        DrawingUtils.NoOp (GetAttribute (AttributeCode.PointLabelFont));
        SetAttribute (AttributeCode.PointLabelFont, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets the picture to render at each point in the chart. 
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Image icon = Image.FromFile (@"icon.gif");
    /// Chart1.Series[2].Attributes.Picture = icon;
    /// Chart1.Series[2].Attributes.LineWidth = 5;
    /// Chart1.Series[2].Attributes.BorderColor = Color.Red;
    /// Chart1.Series[2].Attributes.Color = Color.Wheat;
    /// </code>
    /// </example>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public Image Picture {
      get { object p = GetAttribute(AttributeCode.Picture); return p == null ? GlobalAttributes.m_image: (Image) p; }
      set {
        // The old picture is passed to NoOp before it is replaced.
        DrawingUtils.NoOp (GetAttribute (AttributeCode.Picture));
        SetAttribute (AttributeCode.Picture, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets the Color used to paint the Series or DataPoints. 
    /// </summary>
    /// <example>
    /// This sample shows how to set default color (from the color
    /// cycle) and how to set color of a point to red.
    /// <code language='C#'>
    /// Chart1.Series[2].Attributes.Color = Color.Red;
    /// Chart1.Series[2].Points[0].Attributes.Color = Color.LightGoldenrodYellow;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public virtual Color Color {
      // The fallback is computed per series and point index, not taken as a single chart-wide
      // value.
      get { object c = GetAttribute(AttributeCode.Color); return c == null ? GlobalAttributes.N1(SeriesIndex, PointIndex) : (Color) c; }
      set {
        // An empty color removes the override, so the getter returns the palette color for this
        // series and point again.
        SetAttribute (AttributeCode.Color, value.IsEmpty ? null : (object) value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets an alternative fill color.
    /// </summary>
    /// <example>
    /// This sample shows how to use an alternative fill color
    /// available in some chart types like Pointed Bar to set
    /// the area above the Pointed Bar to a different color.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.AlternateColor = Color.Yellow;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public Color AlternateColor {
      // Without an override, the alternate color is derived from the palette color of this series
      // and point using the Inset border effect.
      get { object c = GetAttribute(AttributeCode.AlternateColor); return c == null ? DrawingUtils.GetBorderEffectColor (BorderEffect.Inset, GlobalAttributes.N1(SeriesIndex, PointIndex)) : (Color) c; }
      set {
        // An empty color removes the override, as for Color.
        SetAttribute (AttributeCode.AlternateColor, value.IsEmpty ? null : (object) value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Sets or gets an enumerated value specifying the pattern to use when rendering
    /// bars and other filled chart types.
    ///
    /// Series are filled with a pattern combined with a foreground color and a background
    /// color to give the illusion of several more series in the chart. This technique
    /// has no drawbacks to color blind people as each series will have a pattern in addition
    /// to a unique color.
    ///
    /// Select the first enumerated pattern value to have patterns automatically cycled for each 
    /// series.
    /// </summary>
    /// <example>
    /// This sample shows how to customize the bitmap pattern that is
    /// applied to the series. This technique is most convenient in
    /// print/grey scale contexts when colors are not used.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.Pattern = HatchStyle.BackwardDiagonal;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public HatchStyle Pattern {
      // Without an override, the pattern cycles by series: series 55 gives 55 % 53 = 2. It is
      // stored as a short and cast back to HatchStyle.
      get { object p = GetAttribute(AttributeCode.Pattern); return p == null ? (HatchStyle) (SeriesIndex % 53) : (HatchStyle) (short) p; }
      set {
        // Stored as a short to match the entry in m_types, which ApplyToBase and DM rely on.
        SetAttribute (AttributeCode.Pattern, (short) value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize));
      }
    }
    /// <summary>
    /// Gets or sets an enumerated value to render series and points 
    /// with some special effects.
    /// </summary>
    /// <example>
    /// This sample applies 3DEdged border effect to the series.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.BorderEffect = BorderEffect.ThreeDEdged;
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public BorderEffect BorderEffect {
      get { object be = GetAttribute(AttributeCode.BorderEffect); return be == null ? GlobalAttributes.m_nBorderEffect : (BorderEffect) be; }
      set {
        SetAttribute (AttributeCode.BorderEffect, value);
        // Border effects can change the view layout, so RecalcView is requested here in addition
        // to the size flags.
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate | PropFlags.PageRecalc | PropFlags.RecalcSize | PropFlags.RecalcView));
      }
    }
    /// <summary>
    /// Sets or get the Universal Resource Locator (URL) that specifies
    /// the link relative to the chart server. Once the chart appears
    /// on a web page, users can click on the chart interior or a specific
    /// part of it to activate an URL which is automatically displayed
    /// by the browser according to the destination specified by this 
    /// property.
    /// Note: Use the Link property in connection to a database to display 
    /// more than just static URL.
    /// </summary>
    /// <obsolete>Use Link.Url</obsolete>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    [Obsolete("Use Link.Url")]
    public string URL {
      // Goes through Link, so both reading and writing URL create a Link when none exists.
      get {
        Link lnk = Link;
        return lnk.Url;
      }
      set {
        Link lnk = Link;
        lnk.Url = value;
      }
    }
    /// <summary>
    /// Gets Link object specifying the link properties for a chart element identified.
    /// Use the result object to set properties for the link.
    /// </summary>
    /// <returns>Link object specifying properties.</returns>
    /// <example>
    /// This sample sets link properties to display a bar uring
    /// Microsoft web site.
    /// <code language='C#'>
    /// Chart1.Series[0].Attributes.Link.Url = @"http://microsoft.com";
    /// </code>
    /// </example>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public Link Link {
      // Reading Link creates and stores a new Link when none exists. As a result, even a read adds
      // an override, can fire a change notification, and makes HasAttributes true.
      get {
        object l = GetAttribute(AttributeCode.Link);
        Link lnk;
        if (l == null) {
          lnk = new Link (this, GlobalAttributes.auv.acx, true);
          SetAttribute (AttributeCode.Link, lnk);
        } else
          lnk = (Link) l;
        return lnk;
      }
    }
    /// <summary>
    /// Sets or gets the degree to which a sector is displaced from the
    /// center of the pie to provide the emphasis on importance of the
    /// sector.
    /// </summary>
    /// <example>
    /// This sample shows how to get a particular point SeparateSlice value.
    /// <code language='C#'>
    /// int slice = Chart1.Series[0].Points[2].Attributes.SeparateSlice;
    /// MessageBox.Show ("These doughnuts are at " + slice.ToString() + " radius", "Illustration");
    /// </code>
    /// </example>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public short SeparateSlice {
      get { object ss = GetAttribute(AttributeCode.SeparateSlice); return ss == null ? GlobalAttributes.m_nSeparateSlice : (short) ss; }
      set {
        SetAttribute (AttributeCode.SeparateSlice, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Gets or sets user-defined data.
    /// </summary>
    /// <example>
    /// <code language='C#'>
    /// Chart1.Series[2].Attributes.Tag = "This Series was defined by an end user, e.g. employee";
    /// </code>
    /// </example>
    [DesignerSerializationVisibility(DesignerSerializationVisibility.Hidden)]
    [Browsable(false)]
    public object Tag {
      // Tag has no chart-wide fallback; without an override, it reads as null.
      get { return GetAttribute(AttributeCode.Tag); }
      set {
        SetAttribute (AttributeCode.Tag, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    /// <summary>
    /// Sets or gets a Boolean value specifying whether lines delimiting
    /// chart bars and sectors are displayed or not. In bar-oriented charts, 
    /// this value also controls whether cell delimiting lines are displayed or 
    /// not for charts that do not fill their sectors and rely on lines to
    /// delimit adjacent sectors.
    /// </summary>
    /// <example>
    /// This sample shows how to get a particular point inernal border value.
    /// <code language='C#'>
    /// bool borderExposed = Chart1.Series[2].Points[3].Attributes.InternalBorder;
    /// cInternalBorder.Checked = borderExposed;
    /// // and assign the same to every point in the current series.
    /// for (int i=0; i &lt; Chart1.DataPointsCount; i++)
    ///   Chart1.Series[2].Points[i].Attributes.InternalBorder = borderExposed;
    ///   
    /// // but you should assign value directly to a point, of course.
    /// </code>
    /// </example>
    [NotifyParentProperty(true)]
    public bool InternalBorder {
      get { object ib = GetAttribute(AttributeCode.InternalBorder); return ib == null ? GlobalAttributes.IsType(ChartType.InternalBorder) : (bool) ib; }
      set {
        SetAttribute (AttributeCode.InternalBorder, value);
        NotifySetProp((SetPropFlag)(PropFlags.Refresh | PropFlags.Invalidate));
      }
    }
    #endregion

    #region Events
    /// <exclude/>
    internal void NotifySetProp (SetPropFlag f) {
      // Instances not yet attached to a chart have no GlobalAttributes, so no notification is
      // sent.
      if (GlobalAttributes != null)
        GlobalAttributes.auv.OnSetProp (f);
    }
    #endregion

    #region Frequently called methods
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeLineStyle() { return GetAttribute(AttributeCode.LineStyle) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeLineWidth() { return GetAttribute(AttributeCode.LineWidth) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeBorder() { return GetAttribute(AttributeCode.ExtendedAttributes) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeBorderEffect() { return GetAttribute(AttributeCode.BorderEffect) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeCylSides() { return GetAttribute(AttributeCode.CylSides) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeMarkerShape() { return GetAttribute(AttributeCode.MarkerShape) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeMarkerSize() { return GetAttribute(AttributeCode.MarkerSize) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePattern() { return GetAttribute(AttributeCode.Pattern) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePointLabelAlign() { return GetAttribute(AttributeCode.PointLabelAlign) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePointLabelAngle() { return GetAttribute(AttributeCode.PointLabelAngle) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePointLabels() { return GetAttribute(AttributeCode.PointLabels) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePointLabelColor() { return GetAttribute(AttributeCode.PointLabelColor) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializePointLabelFont() { return GetAttribute(AttributeCode.PointLabelFont) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeScheme() { return GetAttribute(AttributeCode.Scheme) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeVolume() { return GetAttribute(AttributeCode.Volume) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeAlternateColor() { return GetAttribute(AttributeCode.AlternateColor) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeColor() { return GetAttribute(AttributeCode.Color) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeBorderColor() { return GetAttribute(AttributeCode.BorderColor) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    public bool ShouldSerializeInternalBorder() { return GetAttribute(AttributeCode.InternalBorder) != null; }
    /// <exclude/>
    [EditorBrowsable(EditorBrowsableState.Never)]
    internal bool HasAttributes() { return AttributeTable != null && AttributeTable.Count > 0; }
    #endregion


    /// <summary>
    /// Stored type of each attribute, indexed by the integer value of AttributeCode. The order must
    /// match the enum exactly, because DM casts values and reads or writes them by this type. A
    /// code at or beyond the length of this array is skipped when saving and loading.
    /// </summary>
    static Type[] m_types = new Type[] {
      typeof (ChartType),
      typeof (short),
      typeof (MarkerShape),
      typeof (short),
      typeof (Image),
      typeof (short),
      typeof (short),
      typeof (DashStyle),
      typeof (Color),
      typeof (LabelAlign),
      typeof (short),
      typeof (Scheme),
      typeof (BorderEffect),
      typeof (Color),
      typeof (Color),
      typeof (Link),
      typeof (SmoothFlags),
      typeof (short),
      typeof (bool),
      typeof (short),
      typeof (Gallery),
      typeof (short),
      typeof (bool),
      typeof (bool),
      typeof (bool),
      typeof (short),
      typeof (Color),
      typeof (Font),
      typeof (object),
      typeof (bool),
      typeof (LineCap),
      typeof (LineCap)
    };

    /// <summary>
    /// A single -1 sentinel is used as the default for every enum type in DM.
    /// </summary>
    private enum SentinelValue : int {
      Unset = -1
    }
  }
}
