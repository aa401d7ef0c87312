/*
 * Declares the PV field page presenter. It computes module counts from consumption and returns a
 * generator maximum. It manages module areas: new, copy, delete, rename and select. It builds a
 * picture, starts roof editing and photo plan import, and prepares fast database selection.
 */
using System;
using System.Collections.Generic;
using System.Drawing;

namespace QuareTix.PV.Main.PvField
{
	public interface IPvFieldPresenter
	{
		int MaxAnzahlModule
		{
			get;
		}

		int ModulAnzahlAusVerbrauchBerechnen(int auslegungsfenster, out string meldung);

		List<string> GetZeitRaeume();

		void ActivateWarning(Guid theModulId);

		int GeneratorMaximum();

		Bitmap GeneratePicture();

		void ImportPhotoplanToRoof();

		void StartRoof();

		void ShowDimensionerungsfaktor();

		void ModulAnzahlAusVerbrauchForm();

		string AzimutHint();

		void CopyModulArea();

		void DeleteModulArea();

		void NewModulArea();

		void ChangeModulArea(int newSelectionIdx, bool isHauptseite);

		string RenameModulArea(string newName);

		void InitDbFastSelection();
	}
}
