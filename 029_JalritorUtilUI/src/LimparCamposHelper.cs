/*
 * Resets WebForms, Telerik and CKEditor controls to an empty state: text is blanked, lists go back
 * to their first item or to no selection, checks are removed, and grids and repeaters are rebound
 * with no data. The params overload decides what to do from each control's type. The
 * ControlCollection overloads walk a control tree depth-first, clearing each control's children
 * before the control itself, and skip any control found in ignorarCampos.
 */
using System;
using System.Web.UI.WebControls;
using Telerik.Web.UI;
using System.Drawing;
using System.Web.UI;
using System.Collections.Generic;

namespace Jalritor.Util.UI
{

    /// <summary>
    /// The Class LimparCamposHelper.
    /// </summary>
    public static class LimparCamposHelper
    {
        /// <summary>
        /// Limpars the specified controles.
        /// </summary>
        /// <param name="controles">The controles.</param>
        public static void Limpar(params Control[] controles)
        {
            // The first four checks are separate ifs, and the else-if chain starts at RadGrid, so
            // a control matched by one of the first four can still be matched by the chain. A null
            // entry matches no type and is passed over.
            foreach (var c in controles)
            {
                //Telerik - RadEditor 
                if (c is RadEditor)
                {
                    ((RadEditor)c).Content = String.Empty;
                }

                //Telerik - RadComboBox
                if (c is RadComboBox)
                {

                    var radcmb = ((RadComboBox)c);

                    // A combo with a WebServiceSettings method has all of its items removed and
                    // its selection set to none (-1); any other combo keeps its items and has only
                    // its selection reset.
                    if (!string.IsNullOrEmpty(radcmb.WebServiceSettings.Method))
                    {
                        radcmb.Items.Clear();
                        radcmb.Text = string.Empty;
                        radcmb.SelectedIndex = -1;
                    }
                    else
                    {
                        // A combo with no items is left as it is.
                        if (radcmb.Items.Count > 0)
                        {

                            // The tree is unchecked or unselected depending on its CheckBoxes
                            // mode, then rebound, and the first item's value and text are blanked.
                            if (radcmb.Items[0].Controls.Count > 1)
                            {
                                // A combo holding a tree in its first item expects that tree at
                                // Controls[1]. This is only checked when there are at least two
                                // child controls.
                                if (radcmb.Items[0].Controls[1].GetType().Name.Equals("RadTreeView"))
                                {
                                    var radcmbTree = (RadTreeView)radcmb.Items[0].Controls[1];
                                    if (radcmbTree.CheckBoxes) { radcmbTree.UncheckAllNodes(); } else { radcmbTree.UnselectAllNodes(); }
                                    radcmbTree.DataBind();
                                    radcmb.Items[0].Value = string.Empty;
                                    radcmb.Items[0].Text = string.Empty;
                                }
                            }

                            // A checkbox combo only has its checks cleared and keeps its text;
                            // otherwise the text is cleared and the first item is selected (index
                            // 0, not -1).
                            if (radcmb.CheckBoxes)
                                radcmb.ClearCheckedItems();
                            else
                            {
                                radcmb.Text = string.Empty;
                                radcmb.SelectedIndex = 0;
                            }
                        }
                    }
                }
                //Telerik - RadTreeView
                if (c is RadTreeView)
                {
                    RadTreeView radTree = (RadTreeView)c;
                    // A standalone tree is unchecked or unselected the same way but is not
                    // rebound.
                    if (radTree.CheckBoxes)
                    {
                        radTree.UncheckAllNodes();
                    }
                    else
                    {
                        radTree.UnselectAllNodes();
                    }
                }
                //Telerik - RadColorPicker
                if (c is RadColorPicker)
                {
                    ((RadColorPicker)c).SelectedColor = Color.White;
                }
                //Telerik - RadGrid
                if (c is RadGrid)
                {
                    // Binding to a null source leaves the grid with no rows; DataGrid, GridView,
                    // Repeater and ListView are reset the same way below.
                    RadGrid radGrid = (RadGrid)c;
                    radGrid.DataSource = null;
                    radGrid.DataBind();
                }
                else if (c is TextBox)
                {
                    ((TextBox)c).Text = String.Empty;
                    // A password box does not render its Text, so a value kept across postbacks
                    // can only sit in the value attribute; that attribute is removed as well.
                    if (((TextBox)c).TextMode == TextBoxMode.Password)
                    {
                        ((TextBox)c).Attributes.Remove("value");
                    }
                }
                else if (c is DropDownList)
                {
                    // A list is moved to its first item, not to no selection; an empty list is
                    // left as it is. The same applies to RadioButtonList below.
                    if (((DropDownList)c).Items.Count > 0)
                        ((DropDownList)c).SelectedIndex = 0;
                }
                else if (c is RadioButtonList)
                {
                    if (((RadioButtonList)c).Items.Count > 0)
                        ((RadioButtonList)c).SelectedIndex = 0;
                }
                else if (c is CheckBox)
                {
                    ((CheckBox)c).Checked = false;
                }
                else if (c is Repeater)
                {
                    Repeater repeater = (Repeater)c;
                    repeater.DataSource = null;
                    repeater.DataBind();
                }
                else if (c is Literal)
                {
                    ((Literal)c).Text = string.Empty;
                }
                else if (c is Label)
                {
                    ((Label)c).Text = string.Empty;
                }
                else if (c is HiddenField)
                {
                    ((HiddenField)c).Value = string.Empty;
                }
                else if (c is DataGrid)
                {
                    DataGrid dg = (DataGrid)c;
                    dg.DataSource = null;
                    dg.DataBind();
                }
                else if (c is GridView)
                {
                    GridView radGrid = (GridView)c;
                    radGrid.DataSource = null;
                    radGrid.DataBind();
                }

                else if (c is CKEditor.NET.CKEditorControl)
                {
                    ((CKEditor.NET.CKEditorControl)c).Text = String.Empty;
                }
                else if (c is ListView)
                {
                    ListView lv = (ListView)c;
                    lv.DataSource = null;
                    lv.DataBind();
                }
            }
        }

        /// <summary>
        /// Limpars the specified controles.
        /// </summary>
        /// <param name="controles">The controles.</param>
        public static void Limpar(ControlCollection controles)
        {
            // Passing null means nothing is skipped.
            Limpar(controles, null);
        }

        /// <summary>
        /// Limpars the specified controles.
        /// </summary>
        /// <param name="controles">The controles.</param>
        /// <param name="ignorarCampos">The ignorar campos.</param>
        public static void Limpar(ControlCollection controles, IList<Control> ignorarCampos)
        {
            foreach (Control c in controles)
            {
                if (c is UpdatePanel)
                {
                    // For an UpdatePanel the walk goes through Controls[0], the container that
                    // holds the panel's content.
                    Limpar(c.Controls[0].Controls, ignorarCampos);
                }
                else if (c is Panel)
                {
                    Limpar(c.Controls, ignorarCampos);
                }
                else if (c is MultiView)
                {
                    Limpar(c.Controls, ignorarCampos);
                }
                else if (c is View)
                {
                    Limpar(c.Controls, ignorarCampos);
                }
                else if (c is UserControl)
                {
                    Limpar(c.Controls, ignorarCampos);
                }
                else if (c.Controls.Count > 0)
                {
                    Limpar(c.Controls, ignorarCampos);
                }

                // Skipping applies only to the control itself: its children were already cleared
                // above, so listing a Panel in ignorarCampos still clears the fields inside it.
                bool ignoraCampo = false;

                if (ignorarCampos != null)
                {
                    ignoraCampo = ignorarCampos.Contains(c);
                }

                // A single Control binds to the params overload as a one-element array.
                if (!ignoraCampo) Limpar(c);
            }
        }
    }

}
