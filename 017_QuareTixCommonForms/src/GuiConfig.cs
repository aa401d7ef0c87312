/*
 * Keeps shared user-interface settings: one lazily created instance, the application icon, a color
 * scheme reached through IProgrammColors, and a set of fonts. The color properties read from
 * ProgrammColors, so it has to be assigned before they are read or before ConfigureControls gets a
 * Form. ConfigureControls styles a form, then walks every nested control through GetAllControls
 * and passes each one to ConfigureControl. The static handlers and tree helpers size combo-box
 * drop-downs, stretch or auto-size the last column of UltraTree nodes, and keep tree selection on
 * root nodes, recursing through child nodes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;

using System.Windows.Forms;

using Infragistics.Win.UltraWinTree;

namespace QuareTix.Common.Forms
{
    using System.Runtime.CompilerServices;


    /// <summary>
    /// Класс, описывающий глобальные настройки интерфейсных элементов
    /// </summary>
    public partial class GuiConfig
    {
        /// <summary>
        /// Backing field for Instance; the constructor never sets it, so it stays null until
        /// Instance is first read.
        /// </summary>
        private static GuiConfig instance;
        private Icon applicationIcon;
        /// <summary>
        /// Nothing in this class assigns this field, so it stays null until a caller sets
        /// ProgrammColors.
        /// </summary>
        private IProgrammColors programmColors;
        private Font alsavexFont;

        /// <summary>
        /// Создает новый объект <see cref="GuiConfig"/>
        /// </summary>
        public GuiConfig()
        {
            // Runs once for each GuiConfig created, so the instance behind Instance keeps one font
            // object of size 8.
            this.AlsavexFont = new Font("AlsavexFont", 8);
        }

        /// <summary>
        /// Единственный экземпляр класса <see cref="GuiConfig"/>
        /// </summary>
        public static GuiConfig Instance
        {
            get
            {
                // The first read creates the object and later reads return the same one; the
                // public constructor can still create other, separate instances.
                if (instance == null)
                    instance = new GuiConfig();
                return instance;
            }
        }

        /// <summary>
        /// Возвращает или задаёт иконку приложения
        /// </summary>
        public Icon ApplicationIcon
        {
            get
            {
                return this.applicationIcon;
            }
            set
            {
                this.applicationIcon = value;
            }
        }

        /// <summary>
        /// Возвращает цвет бэкграунда формы
        /// </summary>
        public Color BackGround
        {
            get
            {
                return this.ProgrammColors.BackGround;
            }
        }

        /// <summary>
        /// Возвращает большой шрифт для текста
        /// </summary>
        public Font BigFont
        {
            get
            {
                // A new Font is built on every read, so each caller gets its own object.
                return new Font("BigFont", 12, FontStyle.Bold);
            }
        }

        /// <summary>
        /// Возвращает жирный шрифт
        /// </summary>
        public Font BoldFont
        {
            get
            {
                Font boldFont = new Font("BoldFont", 8, FontStyle.Bold);
                return boldFont;
            }
        }

        /// <summary>
        /// Возвращает цвета границ нижних панелей и панелей инструментов
        /// </summary>
        public Color BottomPanelsBordersToolBars
        {
            get
            {
                return this.ProgrammColors.BottomPanelsBordersToolBars;
            }
        }

        /// <summary>
        /// Возвращает цвет ошибки в контролах
        /// </summary>
        public Color ErrorColor
        {
            get
            {
                // The error color is the scheme's RedFont color.
                return this.ProgrammColors.RedFont;
            }
        }

        /// <summary>
        /// Возвращает цвет тайтла форм и диаграмм
        /// </summary>
        public Color HeadersAndDiagram
        {
            get
            {
                return this.ProgrammColors.HeadersAndDiagram;
            }
        }

        /// <summary>
        /// Возвращает маленький шрифт для текста
        /// </summary>
        public Font SmallFont
        {
            get
            {
                Font smallFont = new Font("SmallFont", 7);
                return smallFont;
            }
        }

        /// <summary>
        /// Возвращает или задаёт реализацию стандартного интерфейса <see cref="IProgrammColors"/>
        /// </summary>
        public IProgrammColors ProgrammColors
        {
            get
            {
                return this.programmColors;
            }

            set
            {
                this.programmColors = value;
            }
        }

        /// <summary>
        /// Возвращает стандартный шрифт программы
        /// </summary>
        public Font AlsavexFont
        {
            get
            {
                return this.alsavexFont;
            }

            private set
            {
                this.alsavexFont = value;
            }
        }

        /// <summary>
        /// Возвращает все вложенные контролы контрола
        /// </summary>
        /// <param name="source">Источник контролов</param>
        /// <returns>Вложенные контролы контрола</returns>
        public static IEnumerable<Control> GetAllControls(Control source)
        {
            // A control with no children yields an empty list, which ends the recursion.
            if (source.Controls.Count == 0)
            {
                return new List<Control>();
            }
            else
            {
                // Starts the result with the direct children and then appends each child's
                // descendants in child order, so a form holding a panel with two buttons gives the
                // panel first, then the two buttons.
                var controls = source.Controls.Cast<Control>().Select(c => c);

                foreach (Control control in source.Controls)
                {
                    // Union also drops repeated references. It is deferred, so the Controls
                    // collections are enumerated only when the caller enumerates the result.
                    controls = controls.Union(GetAllControls(control));
                }

                return controls;
            }   
        }

        /// <summary>
        /// Возвращает все контролы определенного типа
        /// </summary>
        /// <param name="source">Источник контролов</param>
        /// <param name="controlType">Тип контрола</param>
        /// <returns>Список контролов определенного типа</returns>
        public static IEnumerable<Control> GetAllControlsFromType(Control source, Type controlType)
        {
            // The type must match exactly, so a control whose type only derives from controlType
            // is left out. ToList takes a snapshot of the matches.
            List<Control> controls = GuiConfig.GetAllControls(source).Where(c => c.GetType() == controlType).Select(c => c).ToList();
            return controls;
        }

        /// <summary>
        /// Растягивает последнюю колонку узлов дерева по ширине дерева
        /// </summary>
        /// <param name="tree">Дерево</param>
        public static void SizeUltraTree(UltraTree tree)
        {
            foreach (UltraTreeNode rootNode in tree.Nodes)
            {
                StretchLastColumn(rootNode, tree);
            }
        }

        /// <summary>
        /// Конфигурировать контрол DataGrid для режима редактирования
        /// </summary>
        /// <param name="dataGrid">Контрол DataGrid</param>
        public void ConfigForEdit(DataGridView dataGrid)
        {
            dataGrid.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.Single;
            dataGrid.CellBorderStyle = DataGridViewCellBorderStyle.Single;
        }

        /// <summary>
        /// Конфигурирует контролы формы 
        /// </summary>
        /// <param name="control">Контрол, запустивший процедуру конфигурации</param>
        public void ConfigureControls(Control control)
        {
            // Form-level settings apply only when the starting control is a Form. For any other
            // container only its nested controls are configured.
            if (control is Form)
            {
                Form form = (Form)control;
                form.BackColor = this.ProgrammColors.BottomPanelsBordersToolBars;
                form.ShowIcon = false;
                form.ShowInTaskbar = false;
                form.StartPosition = FormStartPosition.CenterScreen;
                form.Icon = this.ApplicationIcon;
                form.FormBorderStyle = FormBorderStyle.Sizable;
            }

            // The starting control itself is not passed to ConfigureControl, only its descendants
            // at every depth.
            foreach (Control innerControl in GetAllControls(control))
            {
                this.ConfigureControl(innerControl);
            }
        }

        /// <summary>
        /// Has the EventHandler signature and widens the drop-down list so the longest item text
        /// fits.
        /// </summary>
        private static void OnComboBoxDropDown(object c, EventArgs e)
        {
            var comboBox = c as ComboBox;
            Graphics g = comboBox.CreateGraphics();
            // Starting from the box width means the list is never narrower than the box. For
            // example, with width 120 and a longest item measuring 150.4, maxWidth becomes 150.
            int maxWidth = comboBox.Width;
            foreach (object item in comboBox.Items)
            {
                string itemValue = comboBox.GetItemText(item);

                var size = g.MeasureString(itemValue, comboBox.Font);
                float w = size.Width;
                if (w > maxWidth)
                {
                    maxWidth = Math.Round(w, 0).ToInt();
                }
            }

            g.Dispose();

            // With more items than MaxDropDownItems the list shows a vertical scrollbar, so its
            // width is added to keep text from being covered; 150 plus a 17-pixel scrollbar gives
            // 167.
            if (comboBox.Items.Count > comboBox.MaxDropDownItems)
            {
                maxWidth += SystemInformation.VerticalScrollBarWidth;
            }

            comboBox.DropDownWidth = maxWidth;
        }

        /// <summary>
        /// Visits a node and all of its descendants. Nodes with their own ColumnSet auto-size their
        /// last column to its content, and other nodes only refresh their metrics.
        /// </summary>
        private static void AutoResizeLastColumns(UltraTreeNode root)
        {
            if (root.Override.ColumnSet != null)
            {
                UltraTreeNodeColumn column = root.Override.ColumnSet.Columns[root.Override.ColumnSet.Columns.Count - 1];
                column.PerformAutoResize(ColumnAutoSizeMode.All);
            }
            else
            {
                root.RefreshMetrics();
            }

            foreach (UltraTreeNode node in root.Nodes)
            {
                AutoResizeLastColumns(node);
            }
        }

        [MethodImpl(MethodImplOptions.NoInlining)]
        private static void StretchLastColumn(UltraTreeNode root, UltraTree tree)
        {
            if (root.Override.ColumnSet != null)
            {
                // Space for the last column is the tree width minus 5 minus one indent per level,
                // with level 0 counting as one indent. For example, width 400 and indent 20 at
                // level 0 give 375, and preferred widths of 100 and 75 for the earlier columns
                // leave 200.
                int leftColumnWidth = tree.Width - 5 - (tree.Indent * (root.Level + 1));
                for (int i = 0; i < root.Override.ColumnSet.Columns.Count - 1; i++)
                {
                    leftColumnWidth = leftColumnWidth - root.Override.ColumnSet.Columns[i].LayoutInfo.PreferredCellSize.Width;
                }

                UltraTreeNodeColumn lastColumn = root.Override.ColumnSet.Columns[root.Override.ColumnSet.Columns.Count - 1];
                // When the earlier columns already use up all the width, the last column keeps its
                // current preferred size.
                if (leftColumnWidth > 0)
                {
                    lastColumn.LayoutInfo.PreferredCellSize = new System.Drawing.Size(leftColumnWidth, lastColumn.LayoutInfo.PreferredCellSize.Height);
                }
            }

            foreach (UltraTreeNode node in root.Nodes)
            {
                StretchLastColumn(node, tree);
            }
        }

        /// <summary>
        /// Moves the selection from a nested node up to its level-0 ancestor, so only root nodes
        /// stay selected. A sender that is not an UltraTree is ignored.
        /// </summary>
        private static void SelectRootNode(object c, NodeEventArgs e)
        {
            UltraTree tree = c as UltraTree;

            if (tree == null)
            {
                return;
            }

            if (tree.SelectedNodes.Count != 0)
            {
                if (tree.SelectedNodes[0].Level != 0)
                {
                    UltraTreeNode node = tree.SelectedNodes[0].Parent;
                    // Climbs parent links until a level-0 node is reached; only the first selected
                    // node is followed.
                    while (node.Level != 0)
                    {
                        node = node.Parent;
                    }

                    // Clearing first leaves the root as the only selected node.
                    tree.SelectedNodes.Clear();
                    node.Selected = true;
                }
            }
        }

        /// <summary>
        /// Re-runs AutoResizeLastColumns from every root node of the tree that raised the event.
        /// </summary>
        private static void OnTreeAutoResize(object c, EventArgs e)
        {
            UltraTree tree = c as UltraTree;

            if (tree == null)
            {
                return;
            }

            foreach (UltraTreeNode rootNode in tree.Nodes)
            {
                AutoResizeLastColumns(rootNode);
            }
        }    
    }
}
