<html>
<head><title>Offensive Strength</title></head>
<body>
<h1>Financial Health of Thailand: Offensive Strength</h1>
<p>Package: {PackageCode}. Data shown: {LimitDisplayData}.</p>
</body>
</html>
