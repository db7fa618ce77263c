using System;
using TorvoZo.Windows.Forms;
namespace Torvozo.CRMApplication
{
    partial class PropertySheetB2CCustomer
    {
        /// <summary>
        /// Verwendete Ressourcen bereinigen.
        /// </summary>
        /// <param name="disposing">True, wenn verwaltete Ressourcen gelöscht werden sollen; andernfalls False.</param>
        protected override void Dispose(bool disposing)
        {
            if (!this.tabControl.TabPages.Contains(this.tabPageCards))
                this.tabControl.TabPages.Add(this.tabPageCards);
            if (!this.tabControl.TabPages.Contains(this.tabPageFamily))
                this.tabControl.TabPages.Add(this.tabPageFamily);
            if (!this.tabControl.TabPages.Contains(this.tabPageFeatures))
                this.tabControl.TabPages.Add(this.tabPageFeatures);
            if (!this.tabControl.TabPages.Contains(this.tabPageGenericFeatures))
                this.tabControl.TabPages.Add(this.tabPageGenericFeatures);
            if (!this.tabControl.TabPages.Contains(this.tabPageGroups))
                this.tabControl.TabPages.Add(this.tabPageGroups);
            if (!this.tabControl.TabPages.Contains(this.tabPageMilesHistory))
                this.tabControl.TabPages.Add(this.tabPageMilesHistory);
            if (!this.tabControl.TabPages.Contains(this.tabPageOrderHistory))
                this.tabControl.TabPages.Add(this.tabPageOrderHistory);
            if (!this.tabControl.TabPages.Contains(this.tabPageRideHistory))
                this.tabControl.TabPages.Add(this.tabPageRideHistory);
            if (!this.tabControl.TabPages.Contains(this.tabPageSaleHistory))
                this.tabControl.TabPages.Add(this.tabPageSaleHistory);

            if (disposing)
            {
                if (!_isGenericManagement)
                {
                    this.dateTimePickerBirthDate.Remove();
                    this.oneToOneRelationB2BCustomer.Remove();
                    this.oneToOneRelationB2CCustomerType.Remove();
                    this.oneToOneRelationCountry.Remove();
                    this.oneToOneRelationHeading.Remove();
                    this.oneToOneRelationNationality.Remove();
                    this.textBoxComment.Remove();
                    this.textBoxAddress1.Remove();
                    this.textBoxAddress2.Remove();
                    this.textBoxAddress3.Remove();
                    this.textBoxAddress4.Remove();
                    this.textBoxEMail.Remove();
                    this.textBoxExternalRef.Remove();
                    this.textBoxFax.Remove();
                    this.textBoxFirstName.Remove();
                    this.textBoxInternalRef.Remove();
                    this.textBoxMobilePhone.Remove();
                    this.textBoxName.Remove();
                    this.textBoxPhone.Remove();
                    this.textBoxTown.Remove();
                    this.textBoxZipCode.Remove();
                    this.oneToOneRelationFamily.Remove();
                    this.oneToOneRelationFiliationBond.Remove();
                    this.oneToNRelationCards.Remove();
                    
                    this.oneToNRelationCards.UseTouchScreenExtension = false;
                }
                else
                {
                    this.oneToNRelationB2CCustomerLinksParents.Remove();
                    this.oneToNRelationB2CCustomerLinksChildren.Remove();
                }
                this.controlReportViewerFamily.Remove();
                this.controlReportViewerMilesHistory.Remove();
                this.controlReportViewerOrderHistory.Remove();
                this.controlReportViewerRideHistory.Remove();
                this.controlReportViewerSaleHistory.Remove();

                if (_photoCaptureImage != null)
                {
                    _photoCaptureImage.Dispose();
                    _photoCaptureImage = null;
                }
                if (panelPhoto.BackgroundImage != null)
                {
                    panelPhoto.BackgroundImage.Dispose();
                    panelPhoto.BackgroundImage = null;
                }
                ParentChanged -= new EventHandler(PropertySheetB2CCustomer_ParentChanged);
                if (_parentForm != null)
                {
                    _parentForm.FormClosing -= new System.Windows.Forms.FormClosingEventHandler(ParentForm_FormClosing);
                }
                this.oneToNRelationCards.AddClicked -= new EventHandler(oneToNRelationCards_AddClicked);
                this.oneToNRelationCards.DeleteClicked -= new EventHandler(oneToNRelationCards_DeleteClicked);
                if (_createdControlGenericDisplayer != null)
                {
                    _createdControlGenericDisplayer.Dispose();
                    _createdControlGenericDisplayer = null;
                }
                if (_createdGenericDisplayerControlManager != null)
                {
                    _createdGenericDisplayerControlManager.OneValueChanged -= GenericDisplayerControlManager_OneValueChanged;
                    _createdGenericDisplayerControlManager.Dispose();
                    _createdGenericDisplayerControlManager = null;
                }
                if (this.controlReportViewerSaleHistory.ReportDocument != null)
                {
                    try
                    {
                        this.controlReportViewerSaleHistory.ReportDocument = null;
                    }
                    catch
                    {
                    }
                    try
                    {
                        this.controlReportViewerSaleHistory.Dispose();
                    }
                    catch
                    {
                    }
                }
                if (this.controlReportViewerRideHistory.ReportDocument != null)
                {
                    try
                    {
                        this.controlReportViewerRideHistory.ReportDocument = null;
                    }
                    catch
                    {
                    }
                    try
                    {
                        this.controlReportViewerRideHistory.Dispose();
                    }
                    catch
                    {
                    }
                }
                if (this.controlReportViewerOrderHistory.ReportDocument != null)
                {
                    try
                    {
                        this.controlReportViewerOrderHistory.ReportDocument = null;
                    }
                    catch
                    {
                    }
                    try
                    {
                        this.controlReportViewerOrderHistory.Dispose();
                    }
                    catch
                    {
                    }
                }
                if (this.controlReportViewerFamily.ReportDocument != null)
                {
                    try
                    {
                        this.controlReportViewerFamily.ReportDocument = null;
                    }
                    catch
                    {
                    }
                    try
                    {
                        this.controlReportViewerFamily.Dispose();
                    }
                    catch
                    {
                    }
                }
                if (this.controlReportViewerMilesHistory.ReportDocument != null)
                {
                    try
                    {
                        this.controlReportViewerMilesHistory.ReportDocument = null;
                    }
                    catch
                    {
                    }
                    try
                    {
                        this.controlReportViewerMilesHistory.Dispose();
                    }
                    catch
                    {
                    }
                }
                if(B2CCustomer != null)
                {
                    B2CCustomer.PropertyChanged -= new System.ComponentModel.PropertyChangedEventHandler(B2CCustomer_PropertyChanged);
                }
                if (components != null)
                    components.Dispose();
            }
            base.Dispose(disposing);
            System.GC.Collect();
            System.GC.WaitForPendingFinalizers();
        }
    }
}
