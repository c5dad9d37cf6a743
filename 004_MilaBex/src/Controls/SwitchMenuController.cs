/*
 * Shows one menu control at a time in row 1 of the panel's last column, and keeps earlier menus on
 * a stack. Passing a control to SwitchMenu pushes it; passing null goes back to the previous menu.
 */
using System.Windows.Forms;
using System.Collections.Generic;

namespace MilaBex.Controls {
    public class SwitchMenuController {
        private TableLayoutPanel baseControl = null;
        private Control startControl = null;
        private Control initialMenuControl = null;
        /// <summary>
        /// The top of this stack is the control currently placed in the panel.
        /// </summary>
        private Stack<Control> switchedMenu = new Stack<Control>();

        public SwitchMenuController(TableLayoutPanel baseControl, Control startControl, Control initialMenu) {
            this.baseControl = baseControl;
            this.startControl = startControl;
            this.initialMenuControl = initialMenu;
        }

        /// <summary>
        /// Each null call pops one entry. For example, stack [A, B] goes to [A] and shows A, then
        /// goes to empty and leaves the cell empty.
        /// </summary>
        public void ClearSwitching() {
            while (switchedMenu.Count > 0) {
                SwitchMenu(null);
            }
        }

        /// <summary>
        /// メニューを変更する
        /// </summary>
        public void SwitchMenu(Control to) {
            Control oldControl = null;
            Control newControl = null;

            // The current top is removed from the panel in both directions, forward and back.
            if (switchedMenu.Count > 0) {
                oldControl = switchedMenu.Peek();
                if (oldControl != null) {
                    baseControl.Controls.Remove(oldControl);
                }
            }

            if (to != null) {
                newControl = to;
                switchedMenu.Push(to);
                baseControl.Controls.Add(newControl, baseControl.ColumnCount - 1, 1);
            } else {
                // The popped control was already removed above, so the entry now on top is added
                // back in its place. With a single entry, clearing the stack leaves the cell
                // empty.
                if (switchedMenu.Count > 1) {
                    oldControl = switchedMenu.Pop();
                    Control nextControl = switchedMenu.Peek();
                    if (nextControl != null) {
                        baseControl.Controls.Add(nextControl, baseControl.ColumnCount - 1, 1);
                    }
                } else {
                    switchedMenu.Clear();
                }
            }
        }
    }
}
