<html>
<head><title>Foreign Investment</title></head>
<body>
<h1>Financial Health of Thailand: Foreign Investment</h1>
<p>Package: {PackageCode}. Data shown: {LimitDisplayData}.</p>
</body>
</html>
