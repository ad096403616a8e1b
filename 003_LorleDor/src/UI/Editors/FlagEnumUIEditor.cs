/*
 * Edits a flags enum in a property grid through a drop-down of check boxes. EditValue lists the
 * enum's nonzero members, ticks those already set, waits while the user edits, and ORs the ticked
 * members into the returned value.
 */
using System;
using System.ComponentModel;
using System.Drawing.Design;
using System.Windows.Forms;
using System.Windows.Forms.Design;

namespace LorleDor.UI.Editors
{
    /// <summary>
    /// Edits a [Flags] enum in a property grid as a drop-down list of check boxes, one per flag.
    /// </summary>
    internal class FlagEnumUIEditor : UITypeEditor
    {
        public override UITypeEditorEditStyle GetEditStyle(ITypeDescriptorContext context)
        {
            return UITypeEditorEditStyle.DropDown;
        }

        public override object EditValue(ITypeDescriptorContext context, IServiceProvider provider, object value)
        {
            IWindowsFormsEditorService service = provider == null ? null : (IWindowsFormsEditorService)provider.GetService(typeof(IWindowsFormsEditorService));
            // Without the editor service, as outside a property grid, or with a null value, the
            // value comes back unchanged.
            if (service == null || value == null) return value;

            Type enumType = value.GetType();
            long current = Convert.ToInt64(value);
            CheckedListBox list = new CheckedListBox { CheckOnClick = true, BorderStyle = BorderStyle.None };
            foreach (object flag in Enum.GetValues(enumType))
            {
                long bits = Convert.ToInt64(flag);
                // Zero members such as None are left out, because (current & 0) == 0 would always
                // tick them. A member with several bits is ticked only when all its bits are set:
                // with current 5, the members 1, 4 and 5 are ticked but 3 is not.
                if (bits != 0) list.Items.Add(flag, (current & bits) == bits);
            }
            service.DropDownControl(list);

            // The result starts from zero, so any bit of the old value that no listed member
            // covers is lost.
            long result = 0;
            foreach (object flag in list.CheckedItems) result |= Convert.ToInt64(flag);
            return Enum.ToObject(enumType, result);
        }
    }
}
