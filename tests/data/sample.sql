-- Sample report for trying out and testing: Sales Register (report 101, select mode 'S').
-- Re-runnable: deletes its rows, then inserts them. One saved setting, "Standard"; the header
-- and footer lines come from the reportid 0 defaults in reportoptions.

DROP TABLE IF EXISTS salesbills;
CREATE TABLE salesbills (BillNo INT PRIMARY KEY, BillDate DATETIME, Customer VARCHAR(40), Area VARCHAR(20),
  Qty INT, Amount DECIMAL(12,2), PrintCount INT DEFAULT 0);
INSERT INTO salesbills VALUES
  (1, '2026-01-05', 'Anand Stores', 'North', 12, 1450.00, 0),
  (2, '2026-01-19', 'Bharat Traders', 'South', 5, 620.50, 0),
  (3, '2026-02-03', 'City Mart', 'East', 20, 2300.00, 0),
  (4, '2026-02-21', 'Deepa Agencies', 'North', 8, 980.25, 0),
  (5, '2026-03-10', 'Evergreen Foods', 'South', 15, 1875.00, 0),
  (6, '2026-04-02', 'Fresh Basket', 'East', 3, 360.00, 0),
  (7, '2026-05-14', 'Anand Stores', 'North', 10, 1210.75, 0),
  (8, '2026-06-28', 'Green Valley', 'South', 25, 3125.00, 0),
  (9, '2026-08-09', 'City Mart', 'East', 7, 845.40, 0),
  (10, '2026-09-17', 'Bharat Traders', 'South', 9, 1099.99, 0),
  (11, '2026-11-06', 'Hill View Stores', 'North', 14, 1690.00, 0),
  (12, '2026-12-22', 'Fresh Basket', 'East', 6, 725.60, 0);

-- The report's data: bills dated in the range (inclusive), in bill order.
CREATE OR REPLACE PROCEDURE dsp_SalesRegister(FromDate DATETIME, ToDate DATETIME)
  SELECT BillNo, BillDate, Customer, Area, Qty, Amount, PrintCount FROM salesbills
    WHERE BillDate BETWEEN FromDate AND ToDate ORDER BY BillNo;

DELETE FROM reportssettings WHERE Reportid = 101;
INSERT INTO reportssettings VALUES (101, 'Sales Register');

DELETE FROM reportaction WHERE Reportid = 101;
INSERT INTO reportaction VALUES (101, 'S', 'dsp_SalesRegister', 1, 'Area', 'salesbills');

-- DOS layout, 72 columns wide. Data types: 1 text, 2 integer sum, 3 two decimals, 5 date.
DELETE FROM reportprintinfo WHERE Reportid = 101;
INSERT INTO reportprintinfo VALUES (101, 1, 'Sales Register 80 Col',
  'BillNo|BillDate|Customer|Area|Qty|Amount', 'BillNo|BillDate|Customer|Area|Qty|Amount',
  '8|10|24|10|8|12', '1|5|1|1|2|3', '0|0|0|0|1|1', '0|0|0|1|0|0');

DELETE FROM organisation;
INSERT INTO organisation VALUES (1, 'Sample Traders', '12 Market Road', 'Gandhi Nagar', 'Chennai 600001',
  'L-1001', 2, 0);

-- The saved setting "Standard" (the default), its layout built by Import From Dos from the layout above.
DELETE FROM reportssprintsettingscustomized WHERE Reportid = 101;
DELETE FROM reportsprintdesigncustomized WHERE Reportid = 101;
INSERT INTO reportssprintsettingscustomized (Reportid, Selectmode, SettingNo, SettingName, HeaderMessage1, HeaderMessage2, HeaderMessage3, FooterMessage1, FooterMessage2, FooterMessage3, IsDefault)
VALUES (101, 'S', 1, 'Standard', 'Sales for the year', '', '', 'Thank you', '', '', 1);
INSERT INTO reportsprintdesigncustomized (Reportid, Selectmode, SettingNo, Design) VALUES (101, 'S', 1, '<?xml version="1.0" encoding="utf-8"?>
<XtraReport Name="" PaperKind="A4" PaperName="A4" PageSize="827, 1169" Landscape="False" Margins="20; 20; 20; 20" DataMember="" Left="0" Top="0" Width="100" Height="50" Text="" TextAlignment="TopLeft" Borders="None" CanGrow="True" CanShrink="False" WordWrap="True" Visible="True" WatermarkText="" WatermarkColor="LightGrey" WatermarkFont="DejaVu Sans;15;0;3">
  <ReportHeaderBand Height="80">
    <XRTable Width="780" Height="80" Borders="All" CanGrow="False">
      <XRTableRow>
        <XRTableCell Width="780" Height="20" TextAlignment="MiddleCenter" Borders="Left, Top, Right" CanGrow="False" Font="DejaVu Sans;8.25;1;3">
          <Binding Property="Text" Member="2 OrganizationInfo.OrganizationName" Format="" />
        </XRTableCell>
      </XRTableRow>
      <XRTableRow>
        <XRTableCell Width="780" Height="20" TextAlignment="MiddleCenter" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;0;3">
          <Binding Property="Text" Member="2 OrganizationInfo.OrgAddressLine1" Format="" />
        </XRTableCell>
      </XRTableRow>
      <XRTableRow>
        <XRTableCell Width="780" Height="20" TextAlignment="MiddleCenter" Borders="Left, Right, Bottom" CanGrow="False" Font="DejaVu Sans;8.25;0;3">
          <Binding Property="Text" Member="2 OrganizationInfo.OrgAddressLine2" Format="" />
        </XRTableCell>
      </XRTableRow>
      <XRTableRow>
        <XRTableCell Width="780" Height="20" Text="Sales Register   between  From Date 01/01/26  To Date 31/12/26" TextAlignment="MiddleCenter" Borders="All" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
      </XRTableRow>
    </XRTable>
  </ReportHeaderBand>
  <PageHeaderBand Height="40">
    <XRTable Width="780" Height="40" Borders="All" CanGrow="False">
      <XRTableRow>
        <XRTableCell Width="80" Height="40" Text="BillNo" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Height="40" Text="BillDate" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Width="240" Height="40" Text="Customer" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Height="40" Text="Area" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Width="80" Height="40" Text="Qty" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Width="120" Height="40" Text="Amount" TextAlignment="MiddleCenter" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
      </XRTableRow>
    </XRTable>
  </PageHeaderBand>
  <DetailBand Height="20">
    <XRTable Width="780" Height="20" Borders="All" CanGrow="False">
      <XRTableRow Borders="All">
        <XRTableCell Width="80" Height="20" TextAlignment="MiddleLeft" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.BillNo" Format="" />
        </XRTableCell>
        <XRTableCell Height="20" TextAlignment="MiddleLeft" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.BillDate" Format="{0:dd/MM/yy}" />
        </XRTableCell>
        <XRTableCell Width="240" Height="20" TextAlignment="MiddleLeft" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.Customer" Format="" />
        </XRTableCell>
        <XRTableCell Height="20" TextAlignment="MiddleLeft" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.Area" Format="" />
        </XRTableCell>
        <XRTableCell Width="80" Height="20" TextAlignment="MiddleLeft" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.Qty" Format="" />
        </XRTableCell>
        <XRTableCell Width="120" Height="20" TextAlignment="MiddleRight" Borders="Left, Right" CanGrow="False">
          <Binding Property="Text" Member="1 Detail Section.Amount" Format="{0:0.00}" />
        </XRTableCell>
      </XRTableRow>
    </XRTable>
  </DetailBand>
  <PageFooterBand Height="40">
    <XRTable Width="780" Height="20" CanGrow="False">
      <XRTableRow Borders="Top">
        <XRTableCell Width="650" Height="20" Text="user1 - 15/12/26" TextAlignment="MiddleLeft" CanGrow="False" Font="DejaVu Sans;8.25;0;3" />
        <XRTableCell Text=" Page Number: " TextAlignment="MiddleRight" Font="DejaVu Sans;8.25;0;3" />
        <XRTableCell Width="30" Font="DejaVu Sans;8.25;0;3">
          <XRPageInfo TextAlignment="MiddleLeft" PageInfo="NumberOfTotal" />
        </XRTableCell>
      </XRTableRow>
    </XRTable>
  </PageFooterBand>
  <ReportFooterBand Height="20">
    <XRTable Width="780" Height="20" CanGrow="False">
      <XRTableRow>
        <XRTableCell Width="80" Height="20" Text="Grand Total" TextAlignment="MiddleCenter" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Height="20" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Width="240" Height="20" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Height="20" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" />
        <XRTableCell Width="80" Height="20" TextAlignment="MiddleRight" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" SummaryFunc="Sum" SummaryRunning="Report" SummaryFormat="">
          <Binding Property="Text" Member="1 Detail Section.Qty" Format="" />
        </XRTableCell>
        <XRTableCell Width="120" Height="20" TextAlignment="MiddleRight" Borders="Top" CanGrow="False" Font="DejaVu Sans;8.25;1;3" SummaryFunc="Sum" SummaryRunning="Report" SummaryFormat="{0:0.00}">
          <Binding Property="Text" Member="1 Detail Section.Amount" Format="" />
        </XRTableCell>
      </XRTableRow>
    </XRTable>
  </ReportFooterBand>
  <GroupHeaderBand Height="0">
    <GroupField Field="Area" Order="Ascending" />
  </GroupHeaderBand>
  <GroupFooterBand Height="20">
    <XRTable Width="780" Height="20" Borders="All" CanGrow="False">
      <XRTableRow>
        <XRTableCell Width="80" Height="20" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" />
        <XRTableCell Height="20" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" />
        <XRTableCell Width="240" Height="20" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" />
        <XRTableCell Height="20" Text="Sub Total" TextAlignment="MiddleCenter" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" />
        <XRTableCell Width="80" Height="20" TextAlignment="MiddleRight" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" SummaryFunc="Sum" SummaryRunning="Group" SummaryFormat="">
          <Binding Property="Text" Member="1 Detail Section.Qty" Format="" />
        </XRTableCell>
        <XRTableCell Width="120" Height="20" TextAlignment="MiddleRight" Borders="Left, Right" CanGrow="False" Font="DejaVu Sans;8.25;5;3" SummaryFunc="Sum" SummaryRunning="Group" SummaryFormat="{0:0.00}">
          <Binding Property="Text" Member="1 Detail Section.Amount" Format="" />
        </XRTableCell>
      </XRTableRow>
    </XRTable>
  </GroupFooterBand>
</XtraReport>');
