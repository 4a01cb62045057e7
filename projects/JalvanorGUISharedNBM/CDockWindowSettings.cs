/*
 * Holds a docking window's auto-hide flag, docked side and width, and floating position and size.
 * It converts these to and from one string of seven fields joined by a separator. ToString writes
 * the fields in a fixed order and FromString reads them back by position, so the two must keep the
 * same order.
 */
using System;

namespace Jalvanor.NBM_TS
{
  public class CDockWindowSettings
  {
    #region Members

    public bool AutoHide;
    public int DockSide;
    public int DockWidth;
    public int FloatingX;
    public int FloatingY;
    public int FloatingWidth;
    public int FloatingHeight;
    /// <summary>
    /// The same character joins the fields in ToString and splits them in FromString.
    /// </summary>
    char m_cSeparator = '|';

    #endregion


    #region Construction

    public CDockWindowSettings()
    {}
    
    public CDockWindowSettings( CDockWindowSettings dws )
    {
      AutoHide = dws.AutoHide;
      DockSide = dws.DockSide;
      DockWidth = dws.DockWidth;
      FloatingX = dws.FloatingX;
      FloatingY = dws.FloatingY;
      FloatingWidth = dws.FloatingWidth;
      FloatingHeight = dws.FloatingHeight;
    }

    #endregion


    #region Public methods

    public void FromString( string s )
    {
      string[] aParams;
      
      aParams = s.Split( new char[] {m_cSeparator} );


      // Caution: Leave this at >= so the number of params can be easily extended
      // .......................................................................... 
      if ( aParams.Length >= 7 )
      {
        // Input with fewer than seven fields leaves every setting unchanged. A field that does not
        // parse makes bool.Parse or int.Parse throw, possibly after earlier fields were already
        // assigned.
        AutoHide       = bool.Parse( aParams[0] );
        DockSide       = int.Parse(  aParams[1] );
        DockWidth      = int.Parse(  aParams[2] );
        FloatingX      = int.Parse(  aParams[3] );
        FloatingY      = int.Parse(  aParams[4] );
        FloatingWidth  = int.Parse(  aParams[5] );
        FloatingHeight = int.Parse(  aParams[6] );
      }
    }


    public override string ToString()
    {
      // Every value is followed by the separator, so "False|2|200|10|20|300|400|" splits into
      // eight parts with an empty last one. FromString accepts this because it needs at least
      // seven.
      return AutoHide.ToString() + m_cSeparator 
           + DockSide.ToString() + m_cSeparator 
           + DockWidth.ToString() + m_cSeparator
           + FloatingX.ToString() + m_cSeparator 
           + FloatingY.ToString() + m_cSeparator 
           + FloatingWidth.ToString() + m_cSeparator 
           + FloatingHeight.ToString() + m_cSeparator;
    }
    #endregion
  }
}
