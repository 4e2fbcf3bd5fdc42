/*
 * Attribute placed on a property to describe how it is displayed. The display type is required and
 * is passed to the constructor. Color, color field, root object type, compare type and lite
 * visibility are optional and are set as named arguments.
 */
using System;

namespace GARRATO.GarroNex.BLL
{
  /// <summary>
  /// AllowMultiple is false, so each property carries at most one DisplayAttribute.
  /// </summary>
  [AttributeUsage(AttributeTargets.Property, AllowMultiple = false)]
  public class DisplayAttribute : Attribute
  {
    private DisplayType displayAs = DisplayType.Text;
    private Boolean color = false;
    private string colorField = "";
    /// <summary>
    /// Defaults to true, so a property shows in lite mode unless a usage sets ShowInLite = false.
    /// </summary>
    private Boolean showInLite = true;
    
    /// <summary>
    /// Not initialised here, so unless set this and compareAs hold their enum's default (zero)
    /// value.
    /// </summary>
    private RootObjectTypes rootObjectType;
    private CompareType compareAs;
    
    public DisplayAttribute(DisplayType DisplayAsControl)
    {
        displayAs = DisplayAsControl;
    }
    public DisplayType DisplayAs
    {
      get 
      {
        return displayAs;
      }
    }
    public bool Color
    {
      get 
      {
        return color;
      }
      set 
      {
        color = value;
      }
    }
    public string ColorField
    {
      get 
      {
        return colorField;
      }
      set
      {
        colorField = value;
      }
    }

    public RootObjectTypes RootObjectType
    {
      get 
      {
        return rootObjectType;
      }
      set
      {
        rootObjectType = value;
      }
    }
    public CompareType CompareAs
    {
      get 
      {
        return compareAs;
      }
      set
      {
        compareAs = value;
      }
    }
    public Boolean ShowInLite
    {
      get 
      {
        return showInLite;
      }
      set 
      {
        showInLite = value;
      }
    }
    
  }
}
