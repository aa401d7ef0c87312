/*
 * Holds the 3D planning state: GUI-bound counts and meteo name built by the value factory, titled
 * screenshot groups for the project report, status flags, cable losses and a project screenshot
 * bitmap. The flags and loss values are plain stored fields with no checks. The controller reads
 * LeereAnlage, AbschattungFehlt and KabelVollstaendig to derive its own flags.
 */
namespace QuareTix.PV.Main.Visual3D
{
    using System.Drawing;
    using System.IO;

    public class Visual3DModel
    {
        #region Fields

        public ValueForGui<int> AnzBelegterFL;

        public ValueForGui<int> AnzPVModuleGes;

        public ValueForGui<int> AnzPVModuleUnverschaltet;

        public ValueForGui<string> MeteoName;

        public string[] ScrShotsProModulFL;

        public ScreenShotsPerTitleList ScreenShotsProjBericht;

        private bool abschattungFehlt;

        private bool direktAbschVorhanden;

        private bool kabelVollstaendig;

        private bool leereAnlage;

        private Bitmap projScreenShot;
        private double absoluteKabelVerluste;
        private double relativeKabelVerluste;

        private bool hasAufgest;

        #endregion

        #region Constructors and Destructors

        /// <summary>
        /// Each GUI value comes from the factory under its own id; the report screenshot list
        /// starts empty so it is non-null after construction.
        /// </summary>
        public Visual3DModel()
        {
            AnzPVModuleGes = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzPVModuleGes);
            AnzPVModuleUnverschaltet = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzPVModuleUnverschaltet);
            AnzBelegterFL = ValueForGUIFactory.GenerateValueForGUI<int>(GUIValueIds.AnzBelegterFL);
            MeteoName = ValueForGUIFactory.GenerateValueForGUI<string>(GUIValueIds.MeteoName3D);
            ScreenShotsProjBericht = new ScreenShotsPerTitleList();
        }

        #endregion

        #region Properties
        public bool LeereAnlage
        {
            get
            {
                return leereAnlage;
            }

            set
            {
                leereAnlage = value;
            }
        }

        public bool KabelVollstaendig
        {
            get
            {
                return kabelVollstaendig;
            }

            set
            {
                kabelVollstaendig = value;
            }
        }

        public bool AufgestVorh
        {
            get
            {
                return hasAufgest;
            }

            set
            {
                hasAufgest = value;
            }
        }

        public double AbsoluteKabelVerluste
        {
            get
            {
                return absoluteKabelVerluste;
            }

            set
            {
                absoluteKabelVerluste = value;
            }
        }

        public double RelativeKabelVerluste
        {
            get
            {
                return relativeKabelVerluste;
            }

            set
            {
                relativeKabelVerluste = value;
            }
        }

        /// <summary>
        /// Clears the current screenshot first, so a missing file leaves it null rather than
        /// keeping the previous image.
        /// </summary>
        public void LoadProjScreenShot(string path)
        {
            ProjScreenShot = null;
            if (! File.Exists(path))
                return;
            // The image is copied and the file-backed bitmap disposed at the end of the using
            // block, releasing the lock GDI+ keeps on a file opened by path. An unreadable image
            // makes the constructor throw, and nothing here catches it.
            using (Bitmap img = new Bitmap(path))
            {
                ProjScreenShot = new Bitmap(img);
            }
        }

        public Bitmap ProjScreenShot
        {
            get
            {
                return projScreenShot;
            }

            set
            {
                projScreenShot = value;
            }
        }

        /// <summary>
        /// True for any non-zero count, negative ones included; a count of 0 gives false.
        /// </summary>
        public bool HasUnverschalteteModule
        {
            get
            {
                return AnzPVModuleUnverschaltet.Value != 0;
            }
        }

        public bool AbschattungFehlt
        {
            get
            {
                return abschattungFehlt;
            }

            set
            {
                abschattungFehlt = value;
            }
        }

        public bool DirektAbschVorhanden
        {
            get
            {
                return direktAbschVorhanden;
            }

            set
            {
                direktAbschVorhanden = value;
            }
        }
        #endregion
    }
}
