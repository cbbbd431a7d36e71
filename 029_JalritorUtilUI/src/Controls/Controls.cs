/*
 * Collects the web controls of chosen types beneath a container and switches them on or off. It
 * also supplies a combo box that shows several data columns per item. Controls keeps state: the
 * get… selectors set type flags, getControls walks the child tree and gathers matching controls
 * into _controls, and HabilitaControles or DesabilitaControles turn on every flag, gather, then
 * toggle Enabled. While disabling, they tag the controls they turned off, so that enabling later
 * restores only those. RadComboBoxMultiColumn takes a list of EstruturaItem column descriptors and
 * builds its header and item templates from it through MultiColumnTemplate. When each item binds,
 * it reads that item's column values and key from the bound data object by reflection.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Web.UI;
using System.Data;
using System.Reflection;
using Jalritor.Util.UI.Controls;
using System.Web.UI.WebControls;
using Jalritor.Util.AppPortal;
using AjaxControlToolkit.HTMLEditor;
using Jalritor.Util;
using Telerik.Web.UI;
using CKEditor.NET;

namespace Jalritor.Util.UI.Controls
{
    /// <summary>
    /// Summary description for Controls
    /// </summary>
    public class Controls
    {
        /// <summary>
        /// Marker attribute name and value written onto a control that the disable pass turns off
        /// while it was still enabled. The enable pass acts only on controls carrying this marker,
        /// so a control that was already disabled beforehand stays disabled.
        /// </summary>
        private const string control_disabled = "control_disabled";
        private const string control_disabled_value = "disabled";
        /// <summary>
        /// Type filters read by addControl. They start false, and the selectors and getAllControl
        /// only ever set them to true; nothing resets them. On one instance the selection therefore
        /// only grows, and after any Habilita/Desabilita call every type stays selected for later
        /// getControls calls.
        /// </summary>
        private bool textBox = false;
        private bool button = false;
        /// <summary>
        /// Has no selector method of its own; only getAllControl sets it, the same as listView.
        /// </summary>
        private bool dropDownList = false;
        private bool radioButtonList = false;
        private bool radComboBox = false;
        private bool checkBox = false;
        private bool checkBoxList = false;
        private bool imageButton = false;
        private bool linkButton = false;
        private bool hyperLink = false;
        private bool dataGrid = false;
        private bool gridView = false;
        private bool radGrid = false;
        private bool radTreeList = false;
        private bool radEditor = false;
        private bool ckEditorControl = false;
        private bool ajaxControlToolkit_HTMLEditor_Editor = false;
        private bool listBox = false;
        private bool listView = false;
        /// <summary>
        /// Result of the current walk. getControls replaces it with a new list on each call, so a
        /// list returned earlier is not altered by a later walk.
        /// </summary>
        private List<System.Web.UI.Control> _controls;

        /// <summary>
        /// Selects one type for the next walk and returns the same instance, so selectors chain,
        /// e.g. getTextBox().getButton().getControls(panel) collects TextBoxes and Buttons.
        /// </summary>
        public Controls getTextBox()
        {
            textBox = true;
            return this;
        }

        public Controls getButton()
        {
            button = true;
            return this;
        }

        public Controls getRadioButtonList()
        {
            radioButtonList = true;
            return this;
        }

        public Controls getRadComboBox()
        {
            radComboBox = true;
            return this;
        }

        public Controls getCheckBox()
        {
            checkBox = true;
            return this;
        }
        public Controls getCheckBoxList()
        {
            checkBoxList = true;
            return this;
        }

        public Controls getImageButton()
        {
            imageButton = true;
            return this;
        }
        public Controls getLinkButton()
        {
            linkButton = true;
            return this;
        }
        public Controls getHyperLink()
        {
            hyperLink = true;
            return this;
        }

        public Controls getDataGrid()
        {
            dataGrid = true;
            return this;
        }
        public Controls getGridView()
        {
            gridView = true;
            return this;
        }
        public Controls getRadGrid()
        {
            radGrid = true;
            return this;
        }
        public Controls getRadTreeList()
        {
            radTreeList = true;
            return this;
        }

        public Controls getRadEditor()
        {
            radEditor = true;
            return this;
        }
        public Controls getCKEditorControl()
        {
            ckEditorControl = true;
            return this;
        }
        public Controls getAjaxControlToolkit_HTMLEditor_Editor()
        {
            ajaxControlToolkit_HTMLEditor_Editor = true;
            return this;
        }

        public Controls getListBox()
        {
            listBox = true;
            return this;
        }

        /// <summary>
        /// Turns on every type filter, including dropDownList and listView, which have no selector
        /// of their own; VisibilidadeControles calls it before each walk.
        /// </summary>
        public Controls getAllControl()
        {
            textBox = true;
            button = true;
            dropDownList = true;
            radioButtonList = true;
            radComboBox = true;
            checkBox = true;
            checkBoxList = true;
            imageButton = true;
            linkButton = true;
            hyperLink = true;
            dataGrid = true;
            gridView = true;
            radGrid = true;
            radTreeList = true;
            radEditor = true;
            ckEditorControl = true;
            ajaxControlToolkit_HTMLEditor_Editor = true;
            listBox = true;
            listView = true;
            return this;
        }

        /// <summary>
        /// Starts a fresh result list and fills it depth-first in child order, each parent before
        /// its own children. The root itself is tested only when it has no children. Example: with
        /// all types selected, a Panel holding a TextBox and then a GridView that contains Buttons
        /// yields the TextBox, the GridView, then those Buttons; the Panel is never tested.
        /// </summary>
        public List<System.Web.UI.Control> getControls(System.Web.UI.Control control)
        {
            _controls = new List<System.Web.UI.Control>();
            selectControls(control);
            return _controls;
        }

        private void selectControls(System.Web.UI.Control control)
        {
            // A leaf root is tested itself; a root with children is skipped and only its
            // descendants are tested.
            if (control.Controls.Count == 0)
            {
                addControl(control);
            }
            else
            {
                // Each child goes to addControl, which tests it and then calls back here when it
                // has children of its own, so the two methods together cover the whole subtree.
                foreach (System.Web.UI.Control item in control.Controls)
                {
                    addControl(item);
                }
            }
        }

        /// <summary>
        /// Only the first branch whose type and flag both match adds the control, so each control
        /// enters the list at most once. A control whose type flag is off falls through to the
        /// later tests. Because RadioButton derives from CheckBox, RadioButtons are collected under
        /// the checkBox flag. The &amp; on bools evaluates both sides but gives the same result as
        /// &amp;&amp;.
        /// </summary>
        private void addControl(System.Web.UI.Control ctr)
        {
            if (ctr is TextBox & textBox) _controls.Add(ctr);
            else if (ctr is Button & button) _controls.Add(ctr);
            else if (ctr is DropDownList & dropDownList) _controls.Add(ctr);
            else if (ctr is RadioButtonList & radioButtonList) _controls.Add(ctr);
            else if (ctr is RadComboBox & radComboBox) _controls.Add(ctr);
            else if (ctr is CheckBox & checkBox) _controls.Add(ctr);
            else if (ctr is CheckBoxList & checkBoxList) _controls.Add(ctr);
            else if (ctr is ImageButton & imageButton) _controls.Add(ctr);
            else if (ctr is LinkButton & linkButton) _controls.Add(ctr);
            else if (ctr is HyperLink & hyperLink) _controls.Add(ctr);
            else if (ctr is DataGrid & dataGrid) _controls.Add(ctr);
            else if (ctr is GridView & gridView) _controls.Add(ctr);
            else if (ctr is RadGrid & radGrid) _controls.Add(ctr);
            else if (ctr is RadTreeList & radTreeList) _controls.Add(ctr);
            else if (ctr is RadEditor & radEditor) _controls.Add(ctr);
            else if (ctr is CKEditorControl & ckEditorControl) _controls.Add(ctr);
            else if (ctr is Editor & ajaxControlToolkit_HTMLEditor_Editor) _controls.Add(ctr);
            else if (ctr is ListBox & listBox) _controls.Add(ctr);
            else if (ctr is ListView & listView) _controls.Add(ctr);

            // Recursion runs whether or not the control was added, so children of unselected
            // containers, and of a grid that was itself added, are still collected.
            if (ctr.Controls.Count > 0) selectControls(ctr);
        }

        /// <summary>
        /// Enables the collected controls under control except those in ignorarControles; which
        /// ones actually change is decided by the marker rule in VisibilidadeControles.
        /// </summary>
        public void HabilitaControles(System.Web.UI.Control control, System.Web.UI.Control[] ignorarControles = null)
        {
            VisibilidadeControles(control, true, ignorarControles);
        }
        /// <summary>
        /// Runs one full pass per root; each pass rebuilds _controls. The controls array must not
        /// be null, since foreach on it would throw.
        /// </summary>
        public void HabilitaControles(System.Web.UI.Control[] controls, System.Web.UI.Control[] ignorarControles = null)
        {
            foreach (System.Web.UI.Control item in controls)
            {
                VisibilidadeControles(item, true, ignorarControles);
            }
        }
        /// <summary>
        /// Disables the collected controls under control, tagging those that were enabled so that a
        /// later HabilitaControles restores exactly them.
        /// </summary>
        public void DesabilitaControles(System.Web.UI.Control control, System.Web.UI.Control[] ignorarControles = null)
        {
            VisibilidadeControles(control, false, ignorarControles);
        }
        /// <summary>
        /// Same as the single-root overload, applied to each root in turn.
        /// </summary>
        public void DesabilitaControles(System.Web.UI.Control[] controls, System.Web.UI.Control[] ignorarControles = null)
        {
            foreach (System.Web.UI.Control item in controls)
            {
                VisibilidadeControles(item, false, ignorarControles);
            }
        }
        /// <summary>
        /// Selects every type, collects the subtree, then applies one rule to each control.
        /// Disable: an enabled control gets the marker and Enabled=false; an already disabled one
        /// gets Enabled=false and no marker. Enable: an unmarked control is skipped by continue; a
        /// marked one loses the marker and gets Enabled=true. Example: an enabled TextBox is
        /// disabled (marker set), then enabled (marker removed, Enabled true). A TextBox disabled
        /// in markup stays disabled after both passes.
        /// </summary>
        private void VisibilidadeControles(System.Web.UI.Control control, bool enabled, System.Web.UI.Control[] ignorarControles = null)
        {
            // Leaves all types selected on this instance for good, which also affects any later
            // getControls call made on it.
            getAllControl();
            getControls(control);
            foreach (var ctr in _controls)
            {
                bool ignorarControl = false;

                // Contains compares with Equals, which for controls that do not override it means
                // the same instance must be passed. Only collected controls are checked, so
                // ignoring a container such as a Panel has no effect. Ignoring a grid does not
                // spare the controls inside it, because they are collected and toggled separately.
                if (ignorarControles != null) ignorarControl = ignorarControles.Contains(ctr);

                // Branches are tried in order: CheckBox comes before CheckBoxList and Button
                // before ImageButton. An ignored control fails its own branch and matches none of
                // the later ones, so it is left untouched.
                if (ctr is TextBox & !ignorarControl)
                {
                    TextBox tx = (TextBox)ctr;
                    // Remove before Add keeps a single marker value. When enabling, the two
                    // else-if tests that follow skip unmarked controls or strip a marker holding
                    // the value "disabled".
                    if (!enabled & tx.Enabled)
                    {
                        tx.Attributes.Remove(control_disabled);
                        tx.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && tx.Attributes[control_disabled] == null) continue;
                    else if (enabled && tx.Attributes[control_disabled] == control_disabled_value) tx.Attributes.Remove(control_disabled);

                    // Reached when disabling, whether the control was enabled or not, and when
                    // enabling a control that has any marker. A marker holding some other value
                    // than "disabled" is kept, but the control is still enabled.
                    tx.Enabled = enabled;

                    // While disabled, a TextBox of type "datetime" has its type attribute changed
                    // to "datetime_disabled", and the enable pass changes it back. The swap also
                    // runs when disabling an already disabled box. Because unmarked boxes are
                    // skipped on enable, such a box keeps "datetime_disabled".
                    if (tx.Attributes["type"] == "datetime" & !enabled)
                    {
                        tx.Attributes.Remove("type");
                        tx.Attributes.Add("type", "datetime_disabled");
                    }
                    else if (tx.Attributes["type"] == "datetime_disabled" & enabled)
                    {
                        tx.Attributes.Remove("type");
                        tx.Attributes.Add("type", "datetime");
                    }
                }
                else if (ctr is DropDownList & !ignorarControl)
                {
                    // Same marker rule as the TextBox branch, without the type swap. The remaining
                    // branches repeat it unchanged for each type.
                    DropDownList dp = (DropDownList)ctr;
                    if (!enabled & dp.Enabled)
                    {
                        dp.Attributes.Remove(control_disabled);
                        dp.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && dp.Attributes[control_disabled] == null) continue;
                    else if (enabled && dp.Attributes[control_disabled] == control_disabled_value) dp.Attributes.Remove(control_disabled);

                    dp.Enabled = enabled;
                }
                else if (ctr is RadioButtonList & !ignorarControl)
                {
                    RadioButtonList rbl = (RadioButtonList)ctr;
                    if (!enabled & rbl.Enabled)
                    {
                        rbl.Attributes.Remove(control_disabled);
                        rbl.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && rbl.Attributes[control_disabled] == null) continue;
                    else if (enabled && rbl.Attributes[control_disabled] == control_disabled_value) rbl.Attributes.Remove(control_disabled);

                    rbl.Enabled = enabled;
                }
                else if (ctr is RadComboBox & !ignorarControl)
                {
                    RadComboBox rdc = (RadComboBox)ctr;
                    if (!enabled & rdc.Enabled)
                    {
                        rdc.Attributes.Remove(control_disabled);
                        rdc.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && rdc.Attributes[control_disabled] == null) continue;
                    else if (enabled && rdc.Attributes[control_disabled] == control_disabled_value) rdc.Attributes.Remove(control_disabled);

                    rdc.Enabled = enabled;
                }
                else if (ctr is CheckBox & !ignorarControl)
                {
                    // RadioButton controls land here too, because RadioButton derives from
                    // CheckBox.
                    CheckBox chkb = (CheckBox)ctr;
                    if (!enabled & chkb.Enabled)
                    {
                        chkb.Attributes.Remove(control_disabled);
                        chkb.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && chkb.Attributes[control_disabled] == null) continue;
                    else if (enabled && chkb.Attributes[control_disabled] == control_disabled_value) chkb.Attributes.Remove(control_disabled);

                    chkb.Enabled = enabled;
                }
                else if (ctr is CheckBoxList & !ignorarControl)
                {
                    CheckBoxList chkbl = (CheckBoxList)ctr;
                    if (!enabled & chkbl.Enabled)
                    {
                        chkbl.Attributes.Remove(control_disabled);
                        chkbl.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && chkbl.Attributes[control_disabled] == null) continue;
                    else if (enabled && chkbl.Attributes[control_disabled] == control_disabled_value) chkbl.Attributes.Remove(control_disabled);

                    chkbl.Enabled = enabled;
                }
                else if (ctr is Button & !ignorarControl)
                {
                    // ImageButton does not derive from Button, so it is handled by its own branch
                    // below.
                    Button btn = (Button)ctr;
                    if (!enabled & btn.Enabled)
                    {
                        btn.Attributes.Remove(control_disabled);
                        btn.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && btn.Attributes[control_disabled] == null) continue;
                    else if (enabled && btn.Attributes[control_disabled] == control_disabled_value) btn.Attributes.Remove(control_disabled);

                    btn.Enabled = enabled;
                }
                else if (ctr is ImageButton & !ignorarControl)
                {
                    ImageButton imgbtn = (ImageButton)ctr;
                    if (!enabled & imgbtn.Enabled)
                    {
                        imgbtn.Attributes.Remove(control_disabled);
                        imgbtn.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && imgbtn.Attributes[control_disabled] == null) continue;
                    else if (enabled && imgbtn.Attributes[control_disabled] == control_disabled_value) imgbtn.Attributes.Remove(control_disabled);

                    imgbtn.Enabled = enabled;
                }
                else if (ctr is LinkButton & !ignorarControl)
                {
                    LinkButton lkbtn = (LinkButton)ctr;
                    if (!enabled & lkbtn.Enabled)
                    {
                        lkbtn.Attributes.Remove(control_disabled);
                        lkbtn.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && lkbtn.Attributes[control_disabled] == null) continue;
                    else if (enabled && lkbtn.Attributes[control_disabled] == control_disabled_value) lkbtn.Attributes.Remove(control_disabled);

                    lkbtn.Enabled = enabled;
                }
                else if (ctr is HyperLink & !ignorarControl)
                {
                    HyperLink hplk = (HyperLink)ctr;
                    if (!enabled & hplk.Enabled)
                    {
                        hplk.Attributes.Remove(control_disabled);
                        hplk.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && hplk.Attributes[control_disabled] == null) continue;
                    else if (enabled && hplk.Attributes[control_disabled] == control_disabled_value) hplk.Attributes.Remove(control_disabled);

                    hplk.Enabled = enabled;
                }
                else if (ctr is DataGrid & !ignorarControl)
                {
                    // Controls inside the grid are in the collected list as well and carry their
                    // own markers, separate from the grid's marker.
                    DataGrid dtg = (DataGrid)ctr;
                    if (!enabled & dtg.Enabled)
                    {
                        dtg.Attributes.Remove(control_disabled);
                        dtg.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && dtg.Attributes[control_disabled] == null) continue;
                    else if (enabled && dtg.Attributes[control_disabled] == control_disabled_value) dtg.Attributes.Remove(control_disabled);

                    dtg.Enabled = enabled;
                }
                else if (ctr is GridView & !ignorarControl)
                {
                    GridView gdv = (GridView)ctr;
                    if (!enabled & gdv.Enabled)
                    {
                        gdv.Attributes.Remove(control_disabled);
                        gdv.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && gdv.Attributes[control_disabled] == null) continue;
                    else if (enabled && gdv.Attributes[control_disabled] == control_disabled_value) gdv.Attributes.Remove(control_disabled);

                    gdv.Enabled = enabled;
                }
                else if (ctr is RadGrid & !ignorarControl)
                {
                    RadGrid rdg = (RadGrid)ctr;
                    if (!enabled & rdg.Enabled)
                    {
                        rdg.Attributes.Remove(control_disabled);
                        rdg.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && rdg.Attributes[control_disabled] == null) continue;
                    else if (enabled && rdg.Attributes[control_disabled] == control_disabled_value) rdg.Attributes.Remove(control_disabled);

                    rdg.Enabled = enabled;
                }
                else if (ctr is RadTreeList & !ignorarControl)
                {
                    RadTreeList tl = (RadTreeList)ctr;
                    if (!enabled & tl.Enabled)
                    {
                        tl.Attributes.Remove(control_disabled);
                        tl.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && tl.Attributes[control_disabled] == null) continue;
                    else if (enabled && tl.Attributes[control_disabled] == control_disabled_value) tl.Attributes.Remove(control_disabled);

                    tl.Enabled = enabled;
                }
                else if (ctr is RadEditor & !ignorarControl)
                {
                    RadEditor red = (RadEditor)ctr;
                    if (!enabled & red.Enabled)
                    {
                        red.Attributes.Remove(control_disabled);
                        red.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && red.Attributes[control_disabled] == null) continue;
                    else if (enabled && red.Attributes[control_disabled] == control_disabled_value) red.Attributes.Remove(control_disabled);

                    red.Enabled = enabled;
                }
                else if (ctr is CKEditorControl & !ignorarControl)
                {
                    CKEditorControl ced = (CKEditorControl)ctr;
                    if (!enabled & ced.Enabled)
                    {
                        ced.Attributes.Remove(control_disabled);
                        ced.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && ced.Attributes[control_disabled] == null) continue;
                    else if (enabled && ced.Attributes[control_disabled] == control_disabled_value) ced.Attributes.Remove(control_disabled);

                    ced.Enabled = enabled;
                }
                else if (ctr is Editor & !ignorarControl)
                {
                    Editor ed = (Editor)ctr;
                    if (!enabled & ed.Enabled)
                    {
                        ed.Attributes.Remove(control_disabled);
                        ed.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && ed.Attributes[control_disabled] == null) continue;
                    else if (enabled && ed.Attributes[control_disabled] == control_disabled_value) ed.Attributes.Remove(control_disabled);

                    ed.Enabled = enabled;
                }
                else if (ctr is ListBox & !ignorarControl)
                {
                    ListBox lb = (ListBox)ctr;
                    if (!enabled & lb.Enabled)
                    {
                        lb.Attributes.Remove(control_disabled);
                        lb.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && lb.Attributes[control_disabled] == null) continue;
                    else if (enabled && lb.Attributes[control_disabled] == control_disabled_value) lb.Attributes.Remove(control_disabled);

                    lb.Enabled = enabled;
                }
                else if (ctr is ListView & !ignorarControl)
                {
                    ListView lv = (ListView)ctr;
                    if (!enabled & lv.Enabled)
                    {
                        lv.Attributes.Remove(control_disabled);
                        lv.Attributes.Add(control_disabled, control_disabled_value);
                    }
                    else if (enabled && lv.Attributes[control_disabled] == null) continue;
                    else if (enabled && lv.Attributes[control_disabled] == control_disabled_value) lv.Attributes.Remove(control_disabled);

                    lv.Enabled = enabled;
                }
            }
        }
    }


    /// <summary>
    /// Combo box that renders each item as a row of columns described by ListaEstruturaItens and
    /// sets each item's Text and Value from the bound object by reflection. ListaEstruturaItens
    /// must be assigned before data binding, since ItemDataBound reads the columns back from
    /// HeaderTemplate.
    /// </summary>
    public class RadComboBoxMultiColumn : RadComboBox
    {
        private List<EstruturaItem> _ListaEstruturaItens;
        public List<EstruturaItem> ListaEstruturaItens
        {
            get
            {
                return _ListaEstruturaItens;
            }
            // Assigning the list rebuilds both templates around the same list instance. Later
            // changes to that list are therefore seen by both templates and by ItemDataBound.
            set
            {
                _ListaEstruturaItens = value;
                HeaderTemplate = new MultiColumnTemplate(_ListaEstruturaItens, TipoTemplate.Header);
                ItemTemplate = new MultiColumnTemplate(_ListaEstruturaItens, TipoTemplate.Item);
            }
        }

        public RadComboBoxMultiColumn() : base()
        {
            // Subscribed once per instance, so every item bound afterwards gets its Text and Value
            // set.
            base.ItemDataBound += new RadComboBoxItemEventHandler(RadComboBoxMultiColumn_ItemDataBound);
        }

        /// <summary>
        /// These overrides only forward to the base class.
        /// </summary>
        protected override void OnInit(EventArgs e)
        {
            base.OnInit(e);
        }

        protected override void OnLoad(EventArgs e)
        {
            base.OnLoad(e);
        }

        protected override void OnPreRender(EventArgs e)
        {
            base.OnPreRender(e);
        }


        protected override void OnDataBinding(EventArgs e)
        {
            base.OnDataBinding(e);
        }


        /// <summary>
        /// Builds the item text from the visible columns, each as "CabecalhoColuna: value", joined
        /// by " | ". Example: visible columns headed Nome and UF, bound to properties holding
        /// Centro and SP, give "Nome: Centro | UF: SP". Hidden columns are left out of this text
        /// but still get a hidden cell in the item template.
        /// </summary>
        private void RadComboBoxMultiColumn_ItemDataBound(object sender, RadComboBoxItemEventArgs e)
        {
                object objHeader = HeaderTemplate;
                // The cast works only when HeaderTemplate was set through ListaEstruturaItens.
                // With no list assigned, HeaderTemplate is null and reading its list throws.
                MultiColumnTemplate itemHeader = (MultiColumnTemplate)objHeader;

                object objDataItem = e.Item.DataItem;
                object dataItem = objDataItem;

            string itemText = string.Empty;
            foreach (EstruturaItem item in itemHeader.ListaEstruturaItens)
            {
                if (item.Visivel)
                {
                    if (!string.IsNullOrEmpty(itemText)) itemText += " | ";
                    // Each visible ItemColuna must name a public instance property of the data
                    // item whose value is not null. Otherwise GetProperty or GetValue returns null
                    // and the call chain throws.
                    itemText += string.Format("{0}: {1}", item.CabecalhoColuna, dataItem.GetType().GetProperty(item.ItemColuna).GetValue(dataItem, null).ToString());
                }
            }
            e.Item.Text = itemText;
            // The Value always comes from a property named Cod, so every bound object must expose
            // it with a non-null value.
            e.Item.Value = dataItem.GetType().GetProperty("Cod").GetValue(dataItem, null).ToString();
        }
    }

    /// <summary>
    /// Describes one column: its header text, the name of the data item property to show, a maximum
    /// width in pixels (0 or less means no limit), and whether it is shown. Visivel starts true, so
    /// a column is visible unless it is turned off.
    /// </summary>
    public class EstruturaItem
    {
        public EstruturaItem()
        {
            Visivel = true;
        }
        public string CabecalhoColuna { get; set; }
        public string ItemColuna { get; set; }
        public int Largura { get; set; }
        public bool Visivel { get; set; }
    }


    /// <summary>
    /// Builds header or item markup for RadComboBoxMultiColumn from the column list it shares with
    /// the combo box. TipoTemplate decides whether the cells get header text or a data-binding
    /// handler.
    /// </summary>
    class MultiColumnTemplate : ITemplate
    {
        private List<EstruturaItem> _ListaEstruturaItens;
        public List<EstruturaItem> ListaEstruturaItens
        {
            get { return _ListaEstruturaItens; }
            set { _ListaEstruturaItens = value; }
        }

        private TipoTemplate _TipoTemplate;
        public TipoTemplate TipoTemplate
        {
            get { return _TipoTemplate; }
            set { _TipoTemplate = value; }
        }

        public MultiColumnTemplate(List<EstruturaItem> listaEstruturaItens, TipoTemplate tipoTemplate)
        {
            ListaEstruturaItens = listaEstruturaItens;
            TipoTemplate = tipoTemplate;
        }

        /// <summary>
        /// Creates a one-row table with one cell per column in list order. Header and item rows
        /// therefore line up cell for cell.
        /// </summary>
        public void InstantiateIn(System.Web.UI.Control container)
        {
            Table tbl = new Table();
            TableRow tr = new TableRow();

            tbl.Style.Add(HtmlTextWriterStyle.Width, "99%");
            tr.CssClass = "form-group row mb-0 px-2";

            foreach (var item in ListaEstruturaItens)
            {
                TableCell td = new TableCell();
                // Hidden columns still produce a cell, hidden through the d-none class, so every
                // row keeps the same cell count as the list.
                td.CssClass = "col pl-1 pr-0" + (item.Visivel ? string.Empty : " d-none");

                // Example: Largura 120 adds max-width:120px to the cell's style; 0 or a negative
                // value adds no limit and leaves the width to the classes.
                if (item.Largura > 0)
                {
                    td.Style.Remove("max-width");
                    td.Style.Add("max-width", item.Largura.ToString() + "px");
                }

                switch (TipoTemplate)
                {
                    case TipoTemplate.Header:
                        td.Text = item.CabecalhoColuna;
                        break;
                    case TipoTemplate.Item:
                        // The property name is stored in the cell's name attribute because
                        // td_DataBinding receives only the cell and reads the name back from
                        // there.
                        td.Attributes.Add("name", item.ItemColuna);
                        td.DataBinding += td_DataBinding;
                        break;
                }
                tr.Cells.Add(td);
            }
            tbl.Rows.Add(tr);
            container.Controls.Add(tbl);
        }

        /// <summary>
        /// Fills an item cell when its container binds. The container must be a RadComboBoxItem,
        /// whose DataItem holds the bound object. The property named by the cell's name attribute
        /// must exist and be non-null, including for hidden columns, or the call chain throws.
        /// </summary>
        private void td_DataBinding(object sender, EventArgs e)
        {
            TableCell td = (TableCell)sender;
            RadComboBoxItem container = (RadComboBoxItem)td.BindingContainer;

            object objDataItem = container.DataItem;
            object dataItem = objDataItem;

            td.Text = dataItem.GetType().GetProperty(td.Attributes["name"]).GetValue(dataItem, null).ToString();
        }
    }
}
