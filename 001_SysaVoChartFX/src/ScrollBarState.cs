/*
 * Keeps the state of a legend scroll bar: the thumb strip rectangle, position m_trackTumb, range
 * m_nScrollMax and a flag set. SetTrack derives the range from how far the content overflows the
 * visible length. TryPress starts a drag when an enabled bar is hit inside m_dragRect. MoveTo
 * turns pointer movement since the anchor into a clamped position. TryCommitChange or
 * ResetToDefault then ends the drag, keeping the new position or returning to m_nAnchor.
 */
using System;
using System.Drawing;
using SysaVo.ChartFX.Base;

namespace SysaVo.ChartFX
{
	#region ScrollBarState

	sealed internal partial class	ScrollBarState
	{
		/// <summary>
		/// Thickness in pixels of the strip that SetTrack keeps along the bottom edge (horizontal)
		/// or the right edge (vertical).
		/// </summary>
		public	const int	EdgeSize = 8;

		#region private members

		private	Rectangle	m_rect;
		private	Rectangle	m_dragRect;
		private	int			m_trackSize;
		private	int			m_trackTumb;
		private	ScrollBarFlags		m_flags;
		private	double		m_proportion;
		private	int			m_nAnchor;
		private	bool		m_bDragging;
		private	int			m_nScrollMax;
		private	int			m_nAnchorTrack;
		private	Point		m_ptAnchor;
		#region ScrollBarFlags

		/// <summary>
		/// Bit values, combined in m_flags.
		/// </summary>
		internal enum ScrollBarFlags
		{
			Horizontal			= 1,
			Dragging			= 2,
			Inverted			= 4,
			Disabled			= 8,
			Paint				= 16
		}
		#endregion ScrollBarFlags
		#endregion private members

		#region ContainsPoint

		/// <summary>
		/// Hit testing uses m_dragRect, not the thumb strip m_rect.
		/// </summary>
		internal bool ContainsPoint( int x, int y )
		{
			return m_dragRect.Contains( x, y );
		}
		#endregion ContainsPoint

		#region TryPress

		/// <summary>
		/// A disabled bar ignores presses even inside its drag area.
		/// </summary>
		internal bool TryPress( int x, int y )
		{
			if ( IsEnabled && ContainsPoint( x, y ) )
			{
				StartDrag( x, y );
				return true;
			}
			return false;
		}
		#endregion TryPress

		#region TryCommitChange

		/// <summary>
		/// Returns false when no drag is in progress; otherwise it ends the drag and keeps the
		/// position reached by MoveTo.
		/// </summary>
		internal bool	TryCommitChange()
		{
			if ( !m_bDragging )
				return false;
			ClearDirty();
			m_bDragging = false;
			return true;
		}
		#endregion TryCommitChange

		#region MoveTo

		/// <summary>
		/// Scales the pixel offset from m_ptAnchor to steps over the travel length minus 3 and
		/// m_trackSize. Example: horizontal, width 100, m_trackSize 17 (travel 80), range 20,
		/// m_nAnchorTrack 5 and a 40 px drag give 5 + 40*20/80 = 15. Integer division truncates,
		/// and the result is clamped to 0..range.
		/// </summary>
		internal bool	MoveTo( int x, int y )
		{
			bool	horizontal = (m_flags & ScrollBarFlags.Horizontal)!=0;

			int		tumb = horizontal ? m_rect.Width : m_rect.Height;

			int		tt;
			if ( !horizontal )
			{
				// Vertically, upward movement counts as positive unless the Inverted flag reverses
				// it.
				tt = (m_ptAnchor.Y-y);
				if ((m_flags & ScrollBarFlags.Inverted)!=0)	tt=-tt;
			}
			else
				tt = x-m_ptAnchor.X ;

			int		pos;

			pos = m_nAnchorTrack + tt*m_nScrollMax/(tumb-3-m_trackSize);

			pos = Math.Min( pos, m_nScrollMax );
			pos = Math.Max( pos, 0);

			// The caller can use this to redraw only when the position really moved.
			bool	changed = ! (pos==m_trackTumb);
			m_trackTumb = pos;
			return changed;
		}
		#endregion MoveTo

		#region ClearDirty

		internal	void	ClearDirty()
		{
			m_bDragging = false;
		}
		#endregion ClearDirty

		#region ResetToDefault

		/// <summary>
		/// Ends any drag and returns the position to m_nAnchor, reporting whether that changed it.
		/// </summary>
		internal	bool	ResetToDefault()
		{
			ClearDirty();
			bool	ret = ( m_trackTumb != m_nAnchor );
			m_trackTumb = m_nAnchor;
			return ret;
		}
		#endregion ResetToDefault

		#region IsDirty

		internal	bool	IsDirty()
		{
			return m_bDragging;
		}
		#endregion IsDirty

		#region properties

		internal int	Position
		{
			get
			{
				return m_trackTumb;
			}
			set
			{
				m_trackTumb = value;
			}
		}

		internal int	Range
		{
			get
			{
				return m_nScrollMax;
			}
			set
			{
				m_nScrollMax = value;
			}
		}

		internal Rectangle	ThumbBounds
		{
			get
			{
				return m_rect;
			}
		}

		internal	bool	IsHorizontal
		{
			get
			{
				return (m_flags & ScrollBarFlags.Horizontal) != 0;
			}
		}

		internal	bool	IsEnabled
		{
			get
			{
				return (m_flags & ScrollBarFlags.Disabled) == 0;
			}
			set
			{
				if ( value )
					m_flags &= ~ScrollBarFlags.Disabled;
				else
					m_flags |= ScrollBarFlags.Disabled;
			}
		}

		public	bool	CanScroll
		{
			get
			{
				// Needs a positive range as well as the enabled state.
				return m_nScrollMax > 0 && IsEnabled;
			}
		}

		internal	ScrollBarFlags	Flags
		{
			get
			{
				return m_flags;
			}
			set
			{
				m_flags = value;
			}
		}
		#endregion properties

		#region Attach

		/// <summary>
		/// Replaces the rectangle, flags, position, range and proportion with the caller's values,
		/// then paints.
		/// </summary>
		internal	void	Attach( IGraphicsEx gx, ScrollBarFlags tbAll, Color bkgnd, Color fore, ref Rectangle rect, double prop, int nScrollPos, int nScrollMax)
		{
			m_rect = rect;
			m_flags = tbAll;
			m_trackTumb = nScrollPos;
			m_nScrollMax = nScrollMax;
			m_proportion = prop;
			DoPaint( gx, bkgnd, fore );
		}
		#endregion Attach

		#region SetTrack

		internal	void	SetTrack( Rectangle rect, int nCapacity, int nTrackSize )
		{
			// The length along the bar axis is taken from the full rectangle before m_rect is
			// narrowed to the EdgeSize strip.
			int	size = IsHorizontal ? rect.Width : rect.Height;
			m_rect = rect;

			if ( IsHorizontal )
			{
				m_rect.Y = m_rect.Bottom-EdgeSize;
				m_rect.Height = EdgeSize;
			}
			else
			{
				m_rect.X = m_rect.Right-EdgeSize;
				m_rect.Width = EdgeSize;
			}

			// IS THERE ROOM?
			if ( size > 0 && size < nTrackSize )
			{
				// THERE IS ROOM AS FRAC OF VERTICAL LENGTH
				m_proportion = size/(double)nTrackSize;

				// WE COULD VIEW IN THIS MANY PIXELS
				int	remainder = nTrackSize - size;

				// HOW MANY STEPS
				m_nScrollMax = remainder/nCapacity;
				if ( 0 != ( remainder % nCapacity ) )
					m_nScrollMax++;
				m_trackTumb = Math.Min(m_nScrollMax, m_trackTumb );
				return;
			}
			// The content fits, or there is no visible length, so scrolling is switched off.
			m_trackTumb = 0;
			m_nScrollMax = 0;
		}
		#endregion SetTrack
	}
	#endregion ScrollBarState
}
