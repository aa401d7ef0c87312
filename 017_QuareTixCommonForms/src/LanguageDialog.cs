/*
 * Lets the user pick one of the LanguageList's visible languages, shown as radio buttons built at
 * run time. Each check change recolours the options and records the checked button's tag. Both the
 * OK click and FormClosing pass that tag to SetLanguage, so pressing OK applies it twice and any
 * other way of closing still applies it.
 */
using System;
using System.Drawing;
using System.Windows.Forms;

namespace QuareTix.Common.Forms
{
    public partial class LanguageDialog : Form
    {
        private readonly LanguageList _languageList;
        /// <summary>
        /// Starts as the list's current language, so closing without a change writes the same tag
        /// back.
        /// </summary>
        private string _chosenLanguageTag;

        public LanguageDialog(LanguageList languageList)
        {
            InitializeComponent();

            GuiConfig.Instance.ConfigureControls( this );

            headerPanel.BackColor = Color.DarkGray;
            
            _languageList = languageList;
            _chosenLanguageTag = _languageList.ChosenLanguage;

            SetupLanguageGroup();
        }

        /// <summary>
        /// Only radio buttons are reset to black; other controls in the group keep their colour.
        /// </summary>
        private void UnselectLanguageOptions()
        {
            for ( int i = 0; i < languageGroup.Controls.Count; i++ )
            {
                if ( languageGroup.Controls[i] is RadioButton )
                {
                    languageGroup.Controls[i].ForeColor = Color.Black;
                }
            }
        }

        private void okButton_Click( object sender, EventArgs e )
        {
            _languageList.SetLanguage( _chosenLanguageTag );
        }

        void languageRadioButton_CheckedChanged( object sender, EventArgs e )
        {
            RadioButton radioButton = sender as RadioButton;

            UnselectLanguageOptions();

            radioButton.ForeColor = Color.FromArgb( 68, 107, 58 );
            _chosenLanguageTag = radioButton.Tag.ToString();
        }

        private void SetupLanguageGroup()
        {
            for ( int i = 0; i < _languageList.VisibleLanguageList.Count; i++ )
            {
                Language language = _languageList.VisibleLanguageList[i];

                // Buttons are stacked 28 pixels apart from a top of 24, so the third language (i =
                // 2) gets Top 80.
                RadioButton newRadioButton = new RadioButton
                {
                    Text = language.LanguageName,
                    Left = 24,
                    Top = 24 + ( i * 28 ),
                    Font = GuiConfig.Instance.BoldFont,
                    Tag = language.LanguageTag
                };
                newRadioButton.CheckedChanged += languageRadioButton_CheckedChanged;
                // The handler is attached before Checked is set, so pre-selecting the current
                // language runs it and colours that option.
                newRadioButton.Checked = language.LanguageTag == _languageList.ChosenLanguage;

                languageGroup.Controls.Add( newRadioButton );
            }
        }

        private void LanguageDialogForm_FormClosing( object sender, FormClosingEventArgs e )
        {
            _languageList.SetLanguage( _chosenLanguageTag );
        }
    }
}
