Imports SELRAZO.Windows.Forms.MaskEditorModule
Imports SELRAZO.Windows.Forms.EditorExModule
Imports SELRAZO.Windows.Forms.DatasetEditorModule
Imports SELRAZO.Windows.Forms.DelimiterEditorModule
Imports SELRAZO.Windows.Forms.FenetreEditFichierModule
Imports SELRAZO.Windows.Forms.TipTextBoxModule
Imports SELRAZO.Windows.Forms.ToolTitleModule
Imports SELRAZO.Windows.Forms.DoubleTrackBarModule
Imports SELRAZO.Windows.Forms.SplashScreenDBBaseModule
Imports SELRAZO.Windows.Forms.BrowserModule

Imports SELRAZO.Config
Imports SELRAZO.Data
Imports SELRAZO.Data.Formes
Imports SELRAZO.Data.Formes.Database
Imports SELRAZO.Data.Formes.Composant
Imports SELRAZO.Carte

Imports SELRAZO.Utilities.Generic
Imports SELRAZO.Utilities.General
Imports SELRAZO.Utilities.WinApi
Imports SELRAZO.Utilities.String
Imports SELRAZO.Utilities.Parseur
Imports SELRAZO.Utilities.Serialize
Imports SELRAZO.Utilities.Emulation

Imports SELRAZO.Carte.Base
Imports SELRAZO.Carte.Entite
Imports SELRAZO.Carte.Generateur
Imports SELRAZO.Carte.Module
Imports SELRAZO.Carte.Composant
Imports SELRAZO.Carte.Label
Imports SELRAZO.Carte.Dessin
Imports SELRAZO.Carte.Legende
Imports SELRAZO.Carte.CommandTbl

Imports SELRAZO.Projet.Base
Imports SELRAZO.Projet.Document
Imports SELRAZO.Projet.Evaluation

Imports SELRAZO.Langage
Imports SELRAZO.Langage.Parser

Imports SELRAZO.Graph.Base.Composant
Imports SELRAZO.Graph.Base.Forme
Imports SELRAZO.Graph.Comp
Imports SELRAZO.Graph.Base

Imports SELRAZO.Editeur.EditeurGenerique

Partial Public Class Mother

#Region " Windows Form Designer generated code "

    Inherits System.Windows.Forms.Form

#End Region

End Class
