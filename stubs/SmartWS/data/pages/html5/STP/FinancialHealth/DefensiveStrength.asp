<html>
<head><title>Defensive Strength</title></head>
<body>
<h1>Financial Health of Thailand: Defensive Strength</h1>
<p>Package: {PackageCode}. Data shown: {LimitDisplayData}.</p>
</body>
</html>
