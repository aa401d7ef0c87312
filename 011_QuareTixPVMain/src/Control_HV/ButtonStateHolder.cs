/*
 * Wraps an UltraButton, remembering the enabled and visible states last set through this holder
 * and copying each change onto the button.
 */
using Infragistics.Win.Misc;

namespace Control_HV
{
  internal class ButtonStateHolder
  {
    private bool isEnabled;
    private bool isVisible;
    private UltraButton button;

    public UltraButton Button
    {
      get
      {
        return button;
      }
      set
      {
        button = value;
      }
    }

    public bool IsEnabled
    {
      get
      {
        // Returns the stored flag, not the button's own state.
        return isEnabled;
      }
      set
      {
        isEnabled = value;
        // Button must be assigned first, or this throws after the flag is already stored.
        Button.Enabled = value;
      }
    }

    public bool IsVisible
    {
      get
      {
        return isVisible;
      }
      set
      {
        isVisible = value;
        Button.Visible = value;
      }
    }
  }
}
