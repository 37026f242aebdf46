<html>
<head><title>CPI vs Interest Rate</title></head>
<body>
<h1>Financial Health of Thailand: CPI vs Interest Rate</h1>
<p>Package: {PackageCode}. Data shown: {LimitDisplayData}.</p>
</body>
</html>
