/*
 * A TextBox that filters typed characters to those of a number and raises EnterKeyPress when Enter
 * is typed. It drops window messages with code 0x7B, and it can move focus on once full.
 * OnlyInteger chooses between strict integer filtering and a looser mode that also allows a
 * decimal point, signs and exponent letters. OnlyPositiveInteger further removes the minus sign.
 */
using System;
using System.Windows.Forms;

namespace Jalvanor.NBM_TS
{
  public class NumericTextBox : TextBox
  {
    #region Events

    /// <summary>
    /// Raised instead of passing Enter to the text, in both filtering modes.
    /// </summary>
    public event EventHandler EnterKeyPress;

    #endregion


    #region Members

    bool m_fOnlyInteger;
    bool m_fOnlyPositiveInteger;
    bool m_fAutoSelectNextControl;

    #endregion


    #region Properties

    public bool OnlyInteger
    {
      get
      {
        return m_fOnlyInteger;
      }

      set
      {
        m_fOnlyInteger = value;
      }
    }


    public bool OnlyPositiveInteger
    {
      get
      {
        return m_fOnlyPositiveInteger;
      }

      set
      {
        m_fOnlyPositiveInteger = value;

        // Turning this on also turns on OnlyInteger, since the positive check only runs in integer
        // mode. Turning it off leaves OnlyInteger as it is.
        if ( value == true )
        {
          OnlyInteger = true;
        }
      }
    }


    public bool AutoSelectNextControl
    {
      get
      {
        return m_fAutoSelectNextControl;
      }

      set
      {
        m_fAutoSelectNextControl = value;
      }
    }

    #endregion


    #region Overlaods

    protected override void WndProc( ref Message m )
    {
      // Suppress the context menu message but pass on all other messages
      // .................................................................
      if ( m.Msg != 0x7B )
      { base.WndProc( ref m ); }     
    }


    protected override void OnKeyPress( KeyPressEventArgs e )
    {
      if ( m_fOnlyInteger )
      {
        // Only digits, '-' unless positive-only, and (char)8 backspace pass through. Every other
        // key is marked handled so it never reaches the text.
        if ( Char.IsDigit( e.KeyChar ) || ( ! m_fOnlyPositiveInteger && ( e.KeyChar == '-' ) ) || ( e.KeyChar == (char)8 ) )
        {
          base.OnKeyPress( e );
        }
        else if ( e.KeyChar == (char)13 )
        {
          if ( EnterKeyPress != null ) EnterKeyPress( this, EventArgs.Empty );
          e.Handled = true;
        }
        else
        {
          e.Handled = true;
        }
      }
      else
      {
        if ( Char.IsDigit( e.KeyChar ) || ( e.KeyChar == '.' ) || ( e.KeyChar == '+' ) || ( e.KeyChar == '-' ) 
          || ( e.KeyChar == 'e' ) || ( e.KeyChar == 'E' )
          || ( e.KeyChar == (char)8 ) )
        {
          base.OnKeyPress( e );
        }
        else if ( e.KeyChar == ',' )
        {
          // A comma is passed on as '.', so typing "3,5" gives "3.5".
          e.KeyChar = '.';
          base.OnKeyPress( e );
        }
        else if ( e.KeyChar == (char)13 )
        {
          if ( EnterKeyPress != null ) EnterKeyPress( this, EventArgs.Empty );
          e.Handled = true;
        }
        else
        {
          e.Handled = true;
        }
      }
    }


    protected override void OnTextChanged( EventArgs e )
    {
      base.OnTextChanged( e );

      // Jump to the next box when this one is full
      // ..........................................
      if ( AutoSelectNextControl && Text.Length >= MaxLength )
      {
        // With MaxLength 4, the fourth character moves focus forward to the next tab stop in
        // Parent, wrapping past the last control. Setting Text in code triggers this as well.
        Parent.SelectNextControl( this, true, true, false, true );
      }

    }

    #endregion
  }
}
